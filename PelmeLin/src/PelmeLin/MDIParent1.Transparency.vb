' Menu and toolbar handlers on the MDI parent that set a transparency percentage and font style
' for the active MainForm child. Each transparency handler runs the same steps in the same order.
' It closes pending layer and hyperbola work, then refuses with a message when DrawMode is 7 and
' TabStop is -1. It then checks exactly one of nine percentage menu items and stores the value in
' DrawState.varTranspProz. Only when IsPrinting is set and the active child is a MainForm does it
' write the value into column 4 of the Grid row at TabStop and save. The font handlers use the
' same guards and either call ApplyFontChanges while IsPrinting is set, or refresh the child's
' text through Updatetext.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets 30 percent. The 40 to 90 handlers below repeat these steps line for line, so a change
    ''' to one normally has to be made in all of them.
    ''' </summary>
    Private Sub SetTransparency30(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency30MenuItem.Click
        ' Pending layer edits, flagged by Dirty, and an active hyperbola are closed before the
        ' guard and the save below run.
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        ' VB's And does not short-circuit, so both comparisons are evaluated. With DrawMode 7 and
        ' TabStop at -1, only the message is shown, and menu checks and varTranspProz keep their
        ' previous values.
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        ' The status label copies the menu item's caption, so what it shows follows the designer
        ' text of that item.
        tsTanspProz.Text = Transparency30MenuItem.Text

        ' The nine items are kept as a radio group by hand: all are cleared and only the chosen
        ' one is checked, so one item stays marked.
        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = True
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 30

        ' ActiveScanForm is reloaded from ActiveMdiChild on every call. With no child open, or
        ' with a child of another type, the TypeOf test fails and only the menu state and
        ' varTranspProz change.
        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm
            Fcv = ActiveScanForm

            ' Without IsPrinting the new percentage stays only in DrawState.varTranspProz and
            ' nothing is written to Grid.
            If IsPrinting Then

                ' Column 4 of the Grid row chosen by TabStop receives the percentage, e.g. 30 from
                ' this handler.
                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                ' The Grid cell is written before SaveObjChanges, so the save sees the new
                ' percentage.
                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                ' IsPrinting is cleared here, so a second click without a new edit changes only
                ' the menu state and varTranspProz.
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                ' The refresh runs after the save and the resets, so the repaint sees the stored
                ' value and cleared flags.
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sequence as SetTransparency30, with 40 as the value.
    ''' </summary>
    Private Sub SetTransparency40(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency40MenuItem.Click
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        tsTanspProz.Text = Transparency40MenuItem.Text

        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = True
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 40

        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm

            Fcv = ActiveScanForm

            If IsPrinting Then

                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sequence as SetTransparency30, with 50 as the value.
    ''' </summary>
    Private Sub SetTransparency50(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency50MenuItem.Click
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        tsTanspProz.Text = Transparency50MenuItem.Text

        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = True
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 50

        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm
            Fcv = ActiveScanForm

            If IsPrinting Then

                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sequence as SetTransparency30, with 60 as the value.
    ''' </summary>
    Private Sub SetTransparency60(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency60MenuItem.Click
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        tsTanspProz.Text = Transparency60MenuItem.Text

        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = True
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 60

        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then
            Dim Fcv As MainForm

            Fcv = ActiveScanForm

            If IsPrinting Then

                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sequence as SetTransparency30, with 70 as the value.
    ''' </summary>
    Private Sub SetTransparency70(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency70MenuItem.Click
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        tsTanspProz.Text = Transparency70MenuItem.Text

        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = True
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 70

        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm
            Fcv = ActiveScanForm

            If IsPrinting Then

                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sequence as SetTransparency30, with 80 as the value.
    ''' </summary>
    Private Sub SetTransparency80(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency80MenuItem.Click
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        tsTanspProz.Text = Transparency80MenuItem.Text

        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = True
        Transparency90MenuItem.Checked = False

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 80

        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm
            Fcv = ActiveScanForm

            If IsPrinting Then
                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same sequence as SetTransparency30, with 90 as the value.
    ''' </summary>
    Private Sub SetTransparency90(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transparency90MenuItem.Click
        If Dirty Then DisactLayers()
        If HyperbolaState.HyperbolaActive Then DoneHyperbola()
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        tsTanspProz.Text = Transparency90MenuItem.Text

        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = True

        ' установка прозрачности обьекта
        DrawState.varTranspProz = 90

        ActiveScanForm = ActiveMdiChild ' получаем указатель на дочернее мдиокно

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm
            Fcv = ActiveScanForm

            If IsPrinting Then

                Globals.Grid(Globals.TabStop, 4) = DrawState.varTranspProz ' текущее значение прозрачности сохраняем в массиве файла

                Fcv.SaveObjChanges()
                Globals.RecordCount = -1 ' сохраняем в БД
                IsPrinting = False
                Globals.FontSize = -1 ' переоткрываем, если открыт профиль для редактирования
                LineSpacing = -1
                Fcv.picWattefall.Refresh()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clicks on cboFont return at once; font choices are handled in the SelectedIndexChanged
    ''' handler further down.
    ''' </summary>
    Private Sub NoOpHandler1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFont.Click
        Exit Sub

    End Sub

    ''' <summary>
    ''' Toggles btnBold on each click, then either applies the font change to the edited object or
    ''' refreshes the text in the active MainForm.
    ''' </summary>
    Private Sub OnBoldClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBold.Click

        ' Pending layers are closed as in the transparency handlers, but no hyperbola is finished
        ' here.
        If Dirty Then

            DisactLayers()

        End If

        ' Same guard as the transparency handlers: with DrawMode 7 and TabStop -1, the message is
        ' shown and the button state is left untouched.
        If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
            Dim ret As MsgBoxResult : ret = MsgBox(StringTable.DecodeString(56604))
            Exit Sub
        End If

        ' The nested If flips the state: False becomes True, True becomes False.
        If btnBold.Checked = False Then
            btnBold.Checked = True
        Else
            If btnBold.Checked = True Then
                btnBold.Checked = False
            End If
        End If

        ' While IsPrinting is set, ApplyFontChanges does the work and the MDI child is not looked
        ' up.
        If IsPrinting Then

            ApplyFontChanges()

        Else
            ' Any error in the child lookup or in Updatetext jumps to lEx and ends the Sub
            ' quietly, with the button already toggled.
            On Error GoTo lEx
            ActiveScanForm = ActiveMdiChild

            If TypeOf ActiveScanForm Is MainForm Then

                Dim Fcv As MainForm
                Fcv = ActiveScanForm

                ' Not IsPrinting always holds inside this Else, so only DrawMode 4 and the
                ' HeaderLabels(17) match decide whether Updatetext runs.
                If Not IsPrinting And DrawState.DrawMode = 4 Then
                    If HeaderLabels(17) = smChangeText Then Fcv.Updatetext()
                End If

            End If
lEx:

        End If

    End Sub

    ''' <summary>
    ''' Clicks on txtFSize return at once.
    ''' </summary>
    Private Sub NoOpHandler2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFSize.Click
        Exit Sub
    End Sub

    ''' <summary>
    ''' Clicks on tsBorderNo and tsBorder both return at once.
    ''' </summary>
    Private Sub NoOpHandler3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBorderNo.Click
        Exit Sub
    End Sub

    Private Sub NoOpHandler4(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsBorder.Click
        Exit Sub
    End Sub

    ''' <summary>
    ''' Records the chosen font index, enables or disables the Bold and Italic buttons to match the
    ''' styles the family offers, then applies or displays the change.
    ''' </summary>
    Private Sub OnFontSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboFont.SelectedIndexChanged
        ' Any error, such as a FontFamily built from a name that is not an installed family, jumps
        ' to lEx and skips everything after it, including the button updates.
        On Error GoTo lEx
        ActiveScanForm = ActiveMdiChild

        If TypeOf ActiveScanForm Is MainForm Then

            Dim Fcv As MainForm
            Fcv = ActiveScanForm

            ' cboFontNr is stored only while a MainForm child is active; otherwise the selection
            ' is not recorded here.
            DrawState.cboFontNr = cboFont.SelectedIndex

            If Dirty Then DisactLayers()

            If HyperbolaState.HyperbolaActive Then DoneHyperbola()
            Dim fam As New FontFamily(cboFont.Text)
            ' Both style buttons are re-enabled first, and the checks below then disable whichever
            ' style the family lacks.
            btnBold.Enabled = True
            btnItalic.Enabled = True

            ' Order matters here. A family with Bold but no Regular leaves btnBold disabled and
            ' checked. A family with neither Regular nor Bold is checked here and then unchecked
            ' by the Bold block below, so it ends disabled and unchecked.
            If Not fam.IsStyleAvailable(FontStyle.Regular) Then
                btnBold.Enabled = False
                btnBold.Checked = True
            End If

            ' A family without Italic leaves btnItalic disabled and unchecked.
            If Not fam.IsStyleAvailable(FontStyle.Italic) Then
                btnItalic.Enabled = False
                btnItalic.Checked = False
            End If

            If Not fam.IsStyleAvailable(FontStyle.Bold) Then
                btnBold.Enabled = False
                btnBold.Checked = False
            End If
            ' The family is only needed for the three style queries, so it is disposed right after
            ' them.
            fam.Dispose()

            ' One of the two branches runs. Without IsPrinting, the text is refreshed when
            ' HeaderLabels(17) equals smChangeText, with no DrawMode check unlike OnBoldClick.
            ' With IsPrinting, ApplyFontChanges is called.
            If Not IsPrinting Then
                If HeaderLabels(17) = smChangeText Then Fcv.Updatetext()
            End If

            If IsPrinting Then
                ApplyFontChanges()
            End If

        End If
lEx:
    End Sub

    ''' <summary>
    ''' ToolStripButton2 only opens the progress dialog through ShowProgressDialog.
    ''' </summary>
    Private Sub OnRefreshRequested2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        ShowProgressDialog()
    End Sub

End Class
End Namespace
