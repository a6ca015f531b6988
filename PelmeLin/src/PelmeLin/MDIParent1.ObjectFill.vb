' Toolbar and menu handlers on the MDI parent that change how the selected object is drawn in the
' active MainForm child: a render toggle with an optional colour pick, two shape tools, and fixed
' transparency percentages. The handlers keep no fields of their own and work through shared state
' in App.DrawState and App.Globals. The render and transparency handlers reach the child through
' App.Globals.ActiveScanForm, refreshing it from ActiveMdiChild first. When App.Globals.IsPrinting
' is set, a change is written into the App.Globals.Grid row chosen by App.Globals.TabStop and
' MainForm.SaveObjChanges is called. IsPrinting, RecordCount, FontSize and LineSpacing are then
' reset and the waterfall picture box is repainted.
Option Explicit On
Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Toggles App.DrawState.objRenderint between 0 and 1 and keeps the tsRender image in step with
    ''' it (tsBorder for 1, tsBorderNo for 0). There are three paths: non-printing with DrawMode 4
    ''' and a matching header, plain non-printing, and printing, where the starting state is read
    ''' from the grid and the result is saved back.
    ''' </summary>
    Private Sub OnRenderButtonClick(sender As System.Object, e As System.EventArgs) Handles tsRender.Click
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        ' With no active child, or a child of another type, the click does nothing.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim f As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            ' Same guard as in the transparency handlers: DrawMode 7 with TabStop -1 shows a
            ' message and stops before any state changes.
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), , vbNullString)
                Exit Sub
            End If
            If Not App.Globals.IsPrinting And App.DrawState.DrawMode = 4 Then
                ' A runtime error from here on resumes at errorL, so execution drops into the
                ' plain non-printing toggle below instead of leaving the handler.
                On Error GoTo errorL
                ' When HeaderLabels(17) does not match, this block is skipped and the plain toggle
                ' at the next If runs instead.
                If App.Globals.HeaderLabels(17) = App.StringTable.DecodeString(11732) Then
                    ' Turning on here opens the colour dialog. If it is cancelled, objRenderint is
                    ' still left at 1 and the child is still refreshed; objRender visibility is
                    ' not changed on this path.
                    If App.DrawState.objRenderint = 0 Then
                        App.DrawState.objRenderint = 1
                        tsRender.Image = tsBorder.Image
                        If Me.ColorSelector.ShowDialog() = DialogResult.OK Then
                            App.DrawState.varR = Me.ColorSelector.Color.R
                            App.DrawState.varG = Me.ColorSelector.Color.G
                            App.DrawState.varB = Me.ColorSelector.Color.B
                            ' FromArgb with three arguments gives an opaque colour, so picking
                            ' R=255, G=128, B=0 yields alpha 255, and the three labels show "255",
                            ' "128" and "0".
                            App.DrawState.varColorC = Color.FromArgb(App.DrawState.varR, App.DrawState.varG, App.DrawState.varB)
                            f.RedLabel.Text = App.DrawState.varR
                            f.GreenLabel.Text = App.DrawState.varG
                            f.BlueLabel.Text = App.DrawState.varB
                            Me.picColor2.BackColor = App.DrawState.varColorC
                            ' The 14x14 bitmap is a snapshot of the picColor2 swatch, used as the
                            ' objRender image.
                            Dim bmpR As New Bitmap(14, 14)
                            Me.picColor2.DrawToBitmap(bmpR, New Rectangle(0, 0, bmpR.Width, bmpR.Height))
                            ' The old image is disposed only after the new one is assigned, so the
                            ' control never holds a disposed image, and the replaced bitmap's GDI
                            ' resources are released on every pick.
                            Dim oldImage As Image = Me.objRender.Image
                            Me.objRender.Image = bmpR
                            If oldImage IsNot Nothing Then oldImage.Dispose()
                        End If
                        ' Updatetext and Refresh make the child redraw with the new render state
                        ' and colour.
                        f.Updatetext()
                        f.picWattefall.Refresh()
                        Exit Sub
                    ElseIf App.DrawState.objRenderint = 1 Then
                        App.DrawState.objRenderint = 0
                        tsRender.Image = tsBorderNo.Image
                        objRender.Visible = False
                        f.Updatetext()
                        f.picWattefall.Refresh()
                        Exit Sub
                    End If
                End If
errorL:
            End If
            ' Reached when not printing and either DrawMode is not 4, the header did not match, or
            ' an error jumped to errorL; it toggles without a colour dialog.
            If Not App.Globals.IsPrinting Then
                If App.DrawState.objRenderint = 0 Then
                    App.DrawState.objRenderint = 1
                    tsRender.Image = tsBorder.Image
                    objRender.Visible = True
                    ' The label receives decoded string 9950 for on and 12172 for off; the
                    ' printing path below compares the grid against string 12172 when reading
                    ' state.
                    f.lblRemder.Text = App.StringTable.DecodeString(9950)
                    Exit Sub
                ElseIf App.DrawState.objRenderint = 1 Then
                    App.DrawState.objRenderint = 0
                    tsRender.Image = tsBorderNo.Image
                    objRender.Visible = False
                    f.lblRemder.Text = App.StringTable.DecodeString(12172)
                    Exit Sub
                End If
            End If
            ' In printing mode with DrawMode 4, font changes are applied before the render toggle.
            If App.Globals.IsPrinting And App.DrawState.DrawMode = 4 Then
                ApplyFontChanges()
            End If


            ' The starting state comes from the stored grid row, not from earlier clicks, so each
            ' toggle flips the saved value for the object at TabStop.
            If App.Globals.IsPrinting Then
                ' The flag column depends on PageIndex: column 9 when it is 4, column 11
                ' otherwise.
                If App.Globals.PageIndex <> 4 Then
                    If App.Globals.Grid(App.Globals.TabStop, 11) = App.StringTable.DecodeString(12172) Then
                        App.DrawState.objRenderint = 0
                    Else
                        App.DrawState.objRenderint = 1
                    End If
                End If
                If App.Globals.PageIndex = 4 Then
                    If App.Globals.Grid(App.Globals.TabStop, 9) = App.StringTable.DecodeString(12172) Then
                        App.DrawState.objRenderint = 0
                    Else
                        App.DrawState.objRenderint = 1
                    End If
                End If
                If App.DrawState.objRenderint = 0 Then
                    App.DrawState.objRenderint = 1
                    ' Unlike the non-printing path, the label is set to the number 1 or 0 here.
                    f.lblRemder.Text = 1
                    tsRender.Image = tsBorder.Image
                    objRender.Visible = True
                    ' If the dialog is cancelled, objRenderint stays 1 and the object stays
                    ' visible. The grid is not written and IsPrinting remains set, so a later
                    ' click re-reads the unchanged grid value.
                    If App.Globals.PageIndex = 4 Then
                        If Me.ColorSelector.ShowDialog() = DialogResult.OK Then
                            App.DrawState.varR = Me.ColorSelector.Color.R
                            App.DrawState.varG = Me.ColorSelector.Color.G
                            App.DrawState.varB = Me.ColorSelector.Color.B
                            App.DrawState.varColorC = Color.FromArgb(App.DrawState.varR, App.DrawState.varG, App.DrawState.varB)
                            f.RedLabel.Text = App.DrawState.varR
                            f.GreenLabel.Text = App.DrawState.varG
                            f.BlueLabel.Text = App.DrawState.varB
                            Me.picColor2.BackColor = App.DrawState.varColorC
                            Dim bmpR As New Bitmap(14, 14)
                            Me.picColor2.DrawToBitmap(bmpR, New Rectangle(0, 0, bmpR.Width, bmpR.Height))
                            Dim oldImage As Image = Me.objRender.Image
                            Me.objRender.Image = bmpR
                            If oldImage IsNot Nothing Then oldImage.Dispose()
                            ' Layout for PageIndex 4: flag in column 9, then R, G and B in columns
                            ' 11 to 13. Picking (255,128,0) stores "255", "128" and "0" there.
                            App.Globals.Grid(App.Globals.TabStop, 9) = App.StringTable.DecodeString(9950)
                            App.Globals.Grid(App.Globals.TabStop, 11) = CStr(App.DrawState.varR)
                            App.Globals.Grid(App.Globals.TabStop, 12) = CStr(App.DrawState.varG)
                            App.Globals.Grid(App.Globals.TabStop, 13) = CStr(App.DrawState.varB)
                            ' The grid row is filled before SaveObjChanges so the save sees the
                            ' new values. The resets that follow end printing mode and set
                            ' FontSize and LineSpacing back to -1.
                            f.SaveObjChanges()
                            App.Globals.RecordCount = -1
                            App.Globals.IsPrinting = False
                            App.Globals.FontSize = -1
                            App.Globals.LineSpacing = -1
                            f.picWattefall.Refresh()
                            Exit Sub
                        End If
                    End If
                    ' For other pages the layout moves up: flag in column 11, then R, G and B in
                    ' columns 12 to 14.
                    If App.Globals.PageIndex <> 4 Then
                        If Me.ColorSelector.ShowDialog() = DialogResult.OK Then
                            App.DrawState.varR = Me.ColorSelector.Color.R
                            App.DrawState.varG = Me.ColorSelector.Color.G
                            App.DrawState.varB = Me.ColorSelector.Color.B
                            App.DrawState.varColorC = Color.FromArgb(App.DrawState.varR, App.DrawState.varG, App.DrawState.varB)
                            f.RedLabel.Text = App.DrawState.varR
                            f.GreenLabel.Text = App.DrawState.varG
                            f.BlueLabel.Text = App.DrawState.varB
                            Me.picColor2.BackColor = App.DrawState.varColorC
                            Dim bmpR As New Bitmap(14, 14)
                            Me.picColor2.DrawToBitmap(bmpR, New Rectangle(0, 0, bmpR.Width, bmpR.Height))
                            Dim oldImage As Image = Me.objRender.Image
                            Me.objRender.Image = bmpR
                            If oldImage IsNot Nothing Then oldImage.Dispose()
                            App.Globals.Grid(App.Globals.TabStop, 11) = App.StringTable.DecodeString(9950)
                            App.Globals.Grid(App.Globals.TabStop, 12) = CStr(App.DrawState.varR)
                            App.Globals.Grid(App.Globals.TabStop, 13) = CStr(App.DrawState.varG)
                            App.Globals.Grid(App.Globals.TabStop, 14) = CStr(App.DrawState.varB)
                            f.SaveObjChanges()
                            App.Globals.RecordCount = -1
                            App.Globals.IsPrinting = False
                            App.Globals.FontSize = -1
                            App.Globals.LineSpacing = -1
                            f.picWattefall.Refresh()
                            Exit Sub
                        End If
                    End If
                ElseIf App.DrawState.objRenderint = 1 Then
                    ' Turning off opens no dialog. It writes CStr(0), the string "0", into the
                    ' same flag column the read step uses, and leaves the stored RGB columns
                    ' untouched.
                    App.DrawState.objRenderint = 0
                    f.lblRemder.Text = 0
                    objRender.Visible = False
                    tsRender.Image = tsBorderNo.Image
                    If App.Globals.PageIndex = 4 Then
                        App.Globals.Grid(App.Globals.TabStop, 9) = CStr(App.DrawState.objRenderint)
                        f.SaveObjChanges()
                        App.Globals.RecordCount = -1
                        App.Globals.IsPrinting = False
                        App.Globals.FontSize = -1
                        App.Globals.LineSpacing = -1
                        f.picWattefall.Refresh()
                        Exit Sub
                    End If
                    ' Same save and reset sequence as the PageIndex 4 branch; this is the last
                    ' step, so no Exit Sub is needed.
                    If App.Globals.PageIndex <> 4 Then
                        App.Globals.Grid(App.Globals.TabStop, 11) = CStr(App.DrawState.objRenderint)
                        f.SaveObjChanges()
                        App.Globals.RecordCount = -1
                        App.Globals.IsPrinting = False
                        App.Globals.FontSize = -1
                        App.Globals.LineSpacing = -1
                        f.picWattefall.Refresh()
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' FontSize and LineSpacing are set to -1 before the shape routine runs, the same values the
    ''' save paths leave behind.
    ''' </summary>
    Private Sub OnEllipseButtonClick(sender As System.Object, e As System.EventArgs) Handles EllipseToolStripMenuItem.Click
        App.Globals.LineSpacing = -1
        App.Globals.FontSize = -1
        CallShapeEllipse()
    End Sub

    Private Sub OnRectangleButtonClick(sender As System.Object, e As System.EventArgs) Handles RectangleToolStripMenuItem1.Click
        App.Globals.LineSpacing = -1
        App.Globals.FontSize = -1
        CallShapeRec()
    End Sub


    ''' <summary>
    ''' Sets transparency to 10 percent. SetTransparency20 repeats this with 20; only the checked
    ''' item and the stored value differ.
    ''' </summary>
    Private Sub SetTransparency10(sender As System.Object, e As System.EventArgs) Handles Transparency10MenuItem.Click
        ' Pending layer and hyperbola work is closed before the guard, so it happens even when the
        ' guard then exits.
        If App.RuntimeOptions.Dirty = True Then Call DisactLayers()
        If App.HyperbolaState.HyperbolaActive = True Then Call DoneHyperbola()
        Dim F As MainForm
        If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
            Dim retval As MsgBoxResult
            retval = MsgBox(App.StringTable.DecodeString(56604), , vbNullString)
            Exit Sub
        End If
        ' The toolbar text is copied from the menu item, and the nine items act as one exclusive
        ' choice, with only this one checked.
        tsTanspProz.Text = Transparency10MenuItem.Text
        Transparency10MenuItem.Checked = True
        Transparency20MenuItem.Checked = False
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False
        ' The percentage stays in App.DrawState even when nothing is written to the grid, so later
        ' drawing can use it.
        App.DrawState.varTranspProz = 10
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            F = CType(App.Globals.ActiveScanForm, MainForm)
            ' Only in printing mode is the value written to column 4 of the TabStop row and saved,
            ' followed by the same resets as the render handler.
            If App.Globals.IsPrinting Then
                App.Globals.Grid(App.Globals.TabStop, 4) = App.DrawState.varTranspProz
                F.SaveObjChanges()
                App.Globals.RecordCount = -1
                App.Globals.IsPrinting = False
                App.Globals.FontSize = -1
                App.Globals.LineSpacing = -1
                F.picWattefall.Refresh()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Same sequence as SetTransparency10 with 20 percent and Transparency20MenuItem checked.
    ''' </summary>
    Private Sub SetTransparency20(sender As System.Object, e As System.EventArgs) Handles Transparency20MenuItem.Click
        If App.RuntimeOptions.Dirty = True Then Call DisactLayers()
        If App.HyperbolaState.HyperbolaActive = True Then Call DoneHyperbola()
        Dim F As MainForm
        If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
            Dim retval As MsgBoxResult
            retval = MsgBox(App.StringTable.DecodeString(56604), , vbNullString)
            Exit Sub
        End If
        tsTanspProz.Text = Transparency20MenuItem.Text
        Transparency10MenuItem.Checked = False
        Transparency20MenuItem.Checked = True
        Transparency30MenuItem.Checked = False
        Transparency40MenuItem.Checked = False
        Transparency50MenuItem.Checked = False
        Transparency60MenuItem.Checked = False
        Transparency70MenuItem.Checked = False
        Transparency80MenuItem.Checked = False
        Transparency90MenuItem.Checked = False
        App.DrawState.varTranspProz = 20
        App.Globals.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            F = CType(App.Globals.ActiveScanForm, MainForm)
            If App.Globals.IsPrinting Then
                App.Globals.Grid(App.Globals.TabStop, 4) = App.DrawState.varTranspProz
                F.SaveObjChanges()
                App.Globals.RecordCount = -1
                App.Globals.IsPrinting = False
                App.Globals.FontSize = -1
                App.Globals.LineSpacing = -1
                F.picWattefall.Refresh()
            End If
        End If
    End Sub


End Class
End Namespace
