' Sets the drawing line width to a fixed value from 4 to 10 when one of the width menu items is
' clicked. Each handler finishes pending layer work and any hyperbola in progress, records the
' active MDI child in App.Globals.ActiveScanForm, and continues only when that child is a
' MainForm. It then stores the width in App.DrawState.LineWidth, checks one of the ten width menu
' items and shows the width on btnLineW. While App.Globals.IsPrinting is set, it also writes the
' width into the Grid row chosen by TabStop, saves the form's objects, resets several globals and
' redraws picWattefall. The width to menu item pairs are 4 to ToolStripMenuItem5, 5 to 6, 6 to 7,
' 7 to 8, 8 to 9, 9 to 10, and 10 to ToolStripMenuItem21.
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinExplorerBar
Imports Infragistics.Win.UltraWinDock
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores width 4 and checks ToolStripMenuItem5. The sender and e arguments are not read, so
    ''' the handler behaves the same however the click is raised.
    ''' </summary>
    Private Sub OnLineWidth4Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem5.Click
        ' Any runtime error jumps to L0, and the handler returns without a message. Anything
        ' already assigned before the error, such as LineWidth, stays as it was set.
        On Error GoTo L0
        ' DisactLayers runs before the active form is checked, so pending layer work is closed
        ' even when the active child turns out not to be a MainForm.
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        ' DoneHyperbola runs before the new width is stored.
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        ' ActiveScanForm is overwritten on every click, even when ActiveMdiChild is Nothing or is
        ' a form of another type.
        App.Globals.ActiveScanForm = ActiveMdiChild
        ' With no MDI child open, TypeOf Nothing Is MainForm is False. The width, menu checks and
        ' button text are then left unchanged.
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            ' And evaluates both operands. The message is shown only when DrawMode is 7 and
            ' TabStop is -1 together. Exit Sub then leaves the previous width and menu checks
            ' untouched.
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            ' The button text and the Grid cell below are both built from this stored value, not
            ' from the literal.
            App.DrawState.LineWidth = 4
            ' The ten width items act as a radio group. Every item is cleared and only the one for
            ' this width is checked, so the menu shows a single width even if another handler
            ' checked a different item earlier.
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = True
            ToolStripMenuItem6.Checked = False
            ToolStripMenuItem7.Checked = False
            ToolStripMenuItem8.Checked = False
            ToolStripMenuItem9.Checked = False
            ToolStripMenuItem10.Checked = False
            ToolStripMenuItem21.Checked = False
            ' For width 4 the button shows "4" followed by the text returned for code 50151.
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            ' The inner test repeats the outer one, so the body runs under the single condition
            ' that IsPrinting is True.
            If App.Globals.IsPrinting Then
                If App.Globals.IsPrinting Then
                    ' Column 5 of the Grid row at TabStop receives the width as text. If TabStop
                    ' is not a valid row index, the error jumps to L0 before SaveObjChanges is
                    ' reached.
                    App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                    ' SaveObjChanges is called only after the cell already holds the new width.
                    n.SaveObjChanges()
                    ' RecordCount, FontSize and LineSpacing go back to -1 and IsPrinting is
                    ' cleared. A later width click therefore does not write into Grid again until
                    ' IsPrinting is set elsewhere.
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    ' picWattefall is redrawn last, after the shared globals have been reset.
                    n.picWattefall.Refresh()
                End If
            End If
        End If
' L0 is both the error target and the normal end of the handler, so success and failure leave it
' the same way.
L0:
    End Sub

    ''' <summary>
    ''' Stores width 5 and checks ToolStripMenuItem6; otherwise it follows the same flow as the
    ''' width 4 handler.
    ''' </summary>
    Private Sub OnLineWidth5Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem6.Click
        On Error GoTo L0
        ' Here ActiveScanForm is taken before DisactLayers and DoneHyperbola run; the width 4, 9 and 10
        ' handlers take it after them.
        App.Globals.ActiveScanForm = ActiveMdiChild
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            App.DrawState.LineWidth = 5
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = False
            ToolStripMenuItem6.Checked = True
            ToolStripMenuItem7.Checked = False
            ToolStripMenuItem8.Checked = False
            ToolStripMenuItem9.Checked = False
            ToolStripMenuItem10.Checked = False
            ToolStripMenuItem21.Checked = False
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            If App.Globals.IsPrinting Then
                If App.Globals.IsPrinting Then
                    App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                    n.SaveObjChanges()
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    n.picWattefall.Refresh()
                End If
            End If
        End If
L0:
    End Sub

    ''' <summary>
    ''' Stores width 6 and checks ToolStripMenuItem7. Example: with a MainForm active, IsPrinting
    ''' True and TabStop 2, Grid(2, 5) becomes "6" and the form saves. IsPrinting then becomes False
    ''' and the picture is refreshed.
    ''' </summary>
    Private Sub OnLineWidth6Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem7.Click
        On Error GoTo L0
        App.Globals.ActiveScanForm = ActiveMdiChild
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            App.DrawState.LineWidth = 6
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = False
            ToolStripMenuItem6.Checked = False
            ToolStripMenuItem7.Checked = True
            ToolStripMenuItem8.Checked = False
            ToolStripMenuItem9.Checked = False
            ToolStripMenuItem10.Checked = False
            ToolStripMenuItem21.Checked = False
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            If App.Globals.IsPrinting Then
                If App.Globals.IsPrinting Then
                    App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                    n.SaveObjChanges()
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    n.picWattefall.Refresh()
                End If
            End If
        End If
L0:
    End Sub

    ''' <summary>
    ''' Stores width 7 and checks ToolStripMenuItem8, recording ActiveScanForm before the layer and
    ''' hyperbola steps.
    ''' </summary>
    Private Sub OnLineWidth7Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        On Error GoTo L0
        App.Globals.ActiveScanForm = ActiveMdiChild
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            App.DrawState.LineWidth = 7
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = False
            ToolStripMenuItem6.Checked = False
            ToolStripMenuItem7.Checked = False
            ToolStripMenuItem8.Checked = True
            ToolStripMenuItem9.Checked = False
            ToolStripMenuItem10.Checked = False
            ToolStripMenuItem21.Checked = False
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            If App.Globals.IsPrinting Then
                If App.Globals.IsPrinting Then
                    App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                    n.SaveObjChanges()
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    n.picWattefall.Refresh()
                End If
            End If
        End If
L0:
    End Sub

    ''' <summary>
    ''' Stores width 8 and checks ToolStripMenuItem9, with the same guard and printing-row update as
    ''' the other handlers.
    ''' </summary>
    Private Sub OnLineWidth8Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem9.Click
        On Error GoTo L0
        App.Globals.ActiveScanForm = ActiveMdiChild
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            App.DrawState.LineWidth = 8
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = False
            ToolStripMenuItem6.Checked = False
            ToolStripMenuItem7.Checked = False
            ToolStripMenuItem8.Checked = False
            ToolStripMenuItem9.Checked = True
            ToolStripMenuItem10.Checked = False
            ToolStripMenuItem21.Checked = False
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            If App.Globals.IsPrinting Then
                If App.Globals.IsPrinting Then
                    App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                    n.SaveObjChanges()
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    n.picWattefall.Refresh()
                End If
            End If
        End If
L0:
    End Sub

    ''' <summary>
    ''' Stores width 9 and checks ToolStripMenuItem10. Like the width 4 handler, it reads
    ''' ActiveMdiChild only after DisactLayers and DoneHyperbola have run.
    ''' </summary>
    Private Sub OnLineWidth9Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        On Error GoTo L0
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        App.Globals.ActiveScanForm = ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            If App.DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(App.StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            App.DrawState.LineWidth = 9
            ' The button text is set here before the menu checks rather than after them. The final
            ' state is the same either way.
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = False
            ToolStripMenuItem6.Checked = False
            ToolStripMenuItem7.Checked = False
            ToolStripMenuItem8.Checked = False
            ToolStripMenuItem9.Checked = False
            ToolStripMenuItem10.Checked = True
            ToolStripMenuItem21.Checked = False
            If App.Globals.IsPrinting Then
                If App.Globals.IsPrinting Then
                    App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                    n.SaveObjChanges()
                    App.Globals.RecordCount = -1
                    App.Globals.IsPrinting = False
                    App.Globals.FontSize = -1
                    App.Globals.LineSpacing = -1
                    n.picWattefall.Refresh()
                End If
            End If
        End If
L0:
    End Sub

    ''' <summary>
    ''' Stores width 10 and checks ToolStripMenuItem21. This handler has no DrawMode and TabStop
    ''' guard, so it proceeds for any drawing mode whenever a MainForm is active.
    ''' </summary>
    Private Sub OnLineWidth10Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem21.Click
        On Error GoTo L0
        If App.RuntimeOptions.Dirty Then
            DisactLayers()
        End If
        If App.HyperbolaState.IsDrawing Then
            DoneHyperbola()
        End If
        App.Globals.ActiveScanForm = ActiveMdiChild
        If TypeOf App.Globals.ActiveScanForm Is MainForm Then
            Dim n As MainForm = CType(App.Globals.ActiveScanForm, MainForm)
            App.DrawState.LineWidth = 10
            btnLineW.Text = CStr(App.DrawState.LineWidth) & App.StringTable.DecodeString(50151)
            ToolStripMenuItem2.Checked = False
            ToolStripMenuItem3.Checked = False
            ToolStripMenuItem4.Checked = False
            ToolStripMenuItem5.Checked = False
            ToolStripMenuItem6.Checked = False
            ToolStripMenuItem7.Checked = False
            ToolStripMenuItem8.Checked = False
            ToolStripMenuItem9.Checked = False
            ToolStripMenuItem10.Checked = False
            ToolStripMenuItem21.Checked = True
            ' A single IsPrinting test takes the place of the nested pair used by the other
            ' handlers. The body runs under the same condition.
            If App.Globals.IsPrinting Then
                App.Globals.Grid(App.Globals.TabStop, 5) = CStr(App.DrawState.LineWidth)
                n.SaveObjChanges()
                App.Globals.RecordCount = -1
                App.Globals.IsPrinting = False
                App.Globals.FontSize = -1
                App.Globals.LineSpacing = -1
                ' As in the other handlers, the refresh comes after IsPrinting is cleared, so any
                ' code that runs during the redraw sees the flag already False.
                n.picWattefall.Refresh()
            End If
        End If
L0:
    End Sub
End Class

End Namespace
