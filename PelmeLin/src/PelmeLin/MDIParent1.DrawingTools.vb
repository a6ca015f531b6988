' Toolbar and menu handlers on the MDI parent switch the active MainForm child between drawing
' tools (outlines, text, shapes, none) and apply an object colour. The target window is shared
' through EncoderState.ActiveScanForm: most handlers first store ActiveMdiChild there, while
' CallText, ShowSelectedText and OnShapesClick read whatever value an earlier handler left. Tool
' state lives in DrawState and Globals, and toolbar visibility is set to match the chosen tool.
' Before a tool changes, pending layer work (RuntimeOptions.Dirty) and an active hyperbola are
' closed.
Imports PelmeLin.MainForm
Imports System.Threading.Thread
Imports System.Windows.Forms
Imports App

Imports PelmeLin


Namespace PelmeLin
Partial Public Class MDIParent1

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Settings are loaded into the child before its two marker labels are parsed into
    ''' PlotSettings, so the modal dialog starts from current values. A label text that CLng cannot
    ''' convert throws here, and then the dialog never opens.
    ''' </summary>
    Private Sub OpenMarkerDialog()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            frm.GetGlobalSettings()
            frm.GetMarkersSettings()
            frm.lblDistCalc.Text = StringTable.DecodeString(12172)
            PlotSettings.LastDrawTicks = CLng(frm.lblRecMarker.Text)
            PlotSettings.StartTicks = CLng(frm.lblRecMarkerUser.Text)
            Dim result As DialogResult = My.Forms.MarkersTools.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Saves the child's last text first, then calls StartOutline even when no MainForm is active,
    ''' because StartOutline does its own type check.
    ''' </summary>
    Private Sub SaveAndStartOutline(sender As Object, e As EventArgs) Handles tsCallOutLine.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            frm.SaveLastText()
        End If
        StartOutline()
    End Sub

    Public Sub StartOutline()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            ' Unfinished layer and hyperbola work is closed before CallOutlines changes the tool.
            If RuntimeOptions.Dirty Then DisactLayers()
            If HyperbolaState.Active Then DoneHyperbola()
            If frm.tmrString.Enabled Then frm.tmrString.Enabled = False
            CallOutlines()
            tsObjectsOutlineType.Enabled = True
            ' Stores the active child again after CallOutlines, so the shared reference matches
            ' ActiveMdiChild whatever CallOutlines did.
            EncoderState.ActiveScanForm = ActiveMdiChild
            Globals.IsPrinting = False
            frm.lblDistCalc.Text = StringTable.DecodeString(12172)
            frm.tmrString.Enabled = False
            frm.NothingSelected()
            frm.picWattefall.Refresh()
            frm.lblShOut.Text = StringTable.DecodeString(12172)
            ' The outline shape is chosen from the checked submenu item in a fixed priority: Line,
            ' Ellipse, Rectangle, Curves, Arrow. For example, if both Ellipse and Rectangle are
            ' checked, the ellipse outline runs.
            If LineToolStripMenuItem.Checked Then
                CallLineOutline()
                Return
            End If
            If EToolStripMenuItem.Checked Then
                CallEllipseOutline()
                Return
            End If
            If RectangleToolStripMenuItem.Checked Then
                CallRectangelOutline()
                Return
            End If
            If CurvesToolStripMenuItem.Checked Then
                CallCurveOutLIne()
                Return
            End If
            If ArrowToolStripMenuItem.Checked Then
                CallArrow()
                Return
            End If
            ' If no submenu item is checked, the tool falls back to a line outline.
            CallLineOutline()
        End If
    End Sub

    Private Sub OnTextClick(sender As Object, e As EventArgs) Handles tsCallText.Click
        CallText()
    End Sub

    Public Sub CallText()
        ' Acts on the window stored in ActiveScanForm by an earlier handler; it is not re-read from
        ' ActiveMdiChild here.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If RuntimeOptions.Dirty Then DisactLayers()
            If HyperbolaState.Active Then DoneHyperbola()
            cboFont.Visible = True
            txtFSize.Visible = True
            btnBold.Visible = True
            btnItalic.Visible = True
            ' Discards all header labels and leaves a one-element array.
            ReDim Globals.HeaderLabels(0)
            btnObjColor.Visible = True
            tsObjectsOutlineType.Visible = False
            TransparencyDropDownButton.Visible = False
            tsLineType.Visible = False
            btnLineW.Visible = False
            ToolStripSeparator15.Visible = True
            tsTanspProz.Visible = False
            tsCallOutLine.Checked = False
            tsCallShaps.Checked = False
            tsCallText.Checked = True
            tsRender.Visible = True
            objRender.Visible = True
            ToolStripLabel2.Visible = True
            ' Only BorderMode 0 and 1 change the render button. Any other value keeps the image it
            ' had, and objRender stays visible from the line above.
            If DrawState.BorderMode = 1 Then
                tsRender.Image = tsBorder.Image
                objRender.Visible = True
            End If
            If DrawState.BorderMode = 0 Then
                objRender.Visible = False
                tsRender.Image = tsBorderNo.Image
            End If
            ' DrawMode 4 marks text mode; PickObjectColor checks this value before it updates
            ' text.
            DrawState.DrawMode = 4
            frm.NothingSelected()
            frm.lblShOut.Text = StringTable.DecodeString(12175)
            tbnNone.Checked = False
            ' NewText is set only here. ShowSelectedText sets the same toolbar without it, which
            ' separates creating text from editing a selection.
            DrawState.NewText = True
            DrawState.TextEditing = True
            DrawState.TextPending = True
        End If
    End Sub

    ''' <summary>
    ''' Gives the same toolbar setup as CallText for text that is already selected. It does not
    ''' close layers or a hyperbola, reset HeaderLabels, clear the selection, or set NewText.
    ''' </summary>
    Public Sub ShowSelectedText()
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            cboFont.Visible = True
            txtFSize.Visible = True
            btnBold.Visible = True
            btnItalic.Visible = True
            btnObjColor.Visible = True
            tsObjectsOutlineType.Visible = False
            TransparencyDropDownButton.Visible = False
            tsLineType.Visible = False
            btnLineW.Visible = False
            ToolStripSeparator15.Visible = True
            tsTanspProz.Visible = False
            tsCallOutLine.Checked = False
            tsCallShaps.Checked = False
            tsCallText.Checked = True
            tsRender.Visible = True
            objRender.Visible = True
            ToolStripLabel2.Visible = True
            If DrawState.BorderMode = 1 Then
                tsRender.Image = tsBorder.Image
                objRender.Visible = True
            End If
            If DrawState.BorderMode = 0 Then
                objRender.Visible = False
                tsRender.Image = tsBorderNo.Image
            End If
            DrawState.DrawMode = 4
            frm.lblShOut.Text = StringTable.DecodeString(12175)
            tbnNone.Checked = False
            DrawState.TextEditing = True
            DrawState.TextPending = True
        End If
    End Sub

    ''' <summary>
    ''' The type check uses the ActiveScanForm value stored earlier; the handler writes
    ''' ActiveMdiChild into it only partway through.
    ''' </summary>
    Private Sub OnShapesClick(sender As Object, e As EventArgs) Handles tsCallShaps.Click
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If RuntimeOptions.Dirty Then DisactLayers()
            If HyperbolaState.Active Then DoneHyperbola()
            frm.SaveLastText()
            If frm.tmrString.Enabled Then frm.tmrString.Enabled = False
            CallShaps()
            frm.lblShOut.Text = StringTable.DecodeString(9950)
            frm.NothingSelected()
            TransparencyDropDownButton.Enabled = True
            EncoderState.ActiveScanForm = ActiveMdiChild
            Globals.IsPrinting = False
            frm.tmrString.Enabled = False
            frm.picWattefall.Refresh()
            tsRender.Visible = True
            objRender.Visible = True
            ToolStripLabel2.Visible = True
            If DrawState.BorderMode = 1 Then
                tsRender.Image = tsBorder.Image
                objRender.Visible = True
            End If
            If DrawState.BorderMode = 0 Then
                objRender.Visible = False
                tsRender.Image = tsBorderNo.Image
            End If
            ' The shape choice follows Ellipse first, then Rectangle; with neither checked, an
            ' ellipse is used.
            If EllipseToolStripMenuItem.Checked Then
                CallShapeEllipse()
                tsRender.Visible = True
                objRender.Visible = True
                Return
            End If
            If RectangleToolStripMenuItem1.Checked Then
                CallShapeRec()
                tsRender.Visible = True
                objRender.Visible = True
                Return
            End If
            CallShapeEllipse()
            tsRender.Visible = True
            objRender.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' CallNone runs even when the active child is not a MainForm; only the save and refresh depend
    ''' on it.
    ''' </summary>
    Private Sub OnNoneClick(sender As Object, e As EventArgs) Handles tbnNone.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            frm.SaveLastText()
            frm.picWattefall.Refresh()
        End If
        CallNone()
    End Sub

    Private Sub tsObjectsOutlineType_ButtonClick(sender As Object, e As EventArgs) Handles tsObjectsOutlineType.ButtonClick
    End Sub

    ''' <summary>
    ''' Each outline menu handler sets LineSpacing and FontSize to -1 before it starts its shape.
    ''' PickObjectColor writes the same -1 values after saving a grid change.
    ''' </summary>
    Private Sub OnLineOutlineClick(sender As Object, e As EventArgs) Handles LineToolStripMenuItem.Click
        Globals.LineSpacing = -1
        Globals.FontSize = -1
        CallLineOutline()
    End Sub

    Private Sub OnEllipseOutlineClick(sender As Object, e As EventArgs) Handles EToolStripMenuItem.Click
        Globals.LineSpacing = -1
        Globals.FontSize = -1
        CallEllipseOutline()
    End Sub

    Private Sub OnRectangleOutlineClick(sender As Object, e As EventArgs) Handles RectangleToolStripMenuItem.Click
        Globals.LineSpacing = -1
        Globals.FontSize = -1
        CallRectangelOutline()
    End Sub

    Private Sub OnCurveOutlineClick(sender As Object, e As EventArgs) Handles CurvesToolStripMenuItem.Click
        Globals.LineSpacing = -1
        Globals.FontSize = -1
        CallCurveOutLIne()
    End Sub

    ''' <summary>
    ''' The colour applies only to a MainForm child and only after pending layer and hyperbola work
    ''' is closed.
    ''' </summary>
    Private Sub PickObjectColor(sender As Object, e As EventArgs) Handles btnObjColor.Click
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            If RuntimeOptions.Dirty Then
                DisactLayers()
            End If
            If HyperbolaState.Active Then
                DoneHyperbola()
            End If
            ' In DrawMode 7 with TabStop -1, a message is shown and the dialog never opens.
            If DrawState.DrawMode = 7 And Globals.TabStop = -1 Then
                MsgBox(StringTable.DecodeString(56604), MsgBoxStyle.OkOnly)
                Return
            End If
            ' Cancelling the dialog leaves every colour value, label and grid cell unchanged.
            If ColorSelector.ShowDialog() = DialogResult.OK Then
                DrawState.ObjR = ColorSelector.Color.R
                DrawState.ObjG = ColorSelector.Color.G
                DrawState.ObjB = ColorSelector.Color.B
                ' The chosen components are mirrored into three labels on the child and three on
                ' the parent.
                frm.OffsetRedLabel.Text = CStr(DrawState.ObjR)
                frm.OffsetGreenLabel.Text = CStr(DrawState.ObjG)
                frm.ObjectLabel.Text = CStr(DrawState.ObjB)
                RedObjectLabel.Text = CStr(DrawState.ObjR)
                GreenObjectLabel.Text = CStr(DrawState.ObjG)
                BlueObjectLabel.Text = CStr(DrawState.ObjB)
                ' FromArgb with three components gives a fully opaque colour; for example, 255, 0,
                ' 0 gives opaque red.
                DrawState.ObjColor = Color.FromArgb(DrawState.ObjR, DrawState.ObjG, DrawState.ObjB)
                picColor.BackColor = DrawState.ObjColor
                ' Renders the picColor swatch into a 14 by 14 bitmap for the button icon. The old
                ' image is disposed only after the button holds the new one, so the button never
                ' shows a disposed image.
                Dim bmp As New Bitmap(14, 14)
                picColor.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                Dim oldImage As Image = btnObjColor.Image
                btnObjColor.Image = bmp
                If oldImage IsNot Nothing Then oldImage.Dispose()
                ' In text mode while not printing, text is updated only when HeaderLabels(17)
                ' equals a specific decoded string. On Error GoTo L0 skips the update on any error
                ' in that check, such as HeaderLabels having fewer than 18 elements after
                ' CallText's ReDim.
                If Not Globals.IsPrinting And DrawState.DrawMode = 4 Then
                    On Error GoTo L0
                    If Globals.HeaderLabels(17) = StringTable.DecodeString(11732) Then
                        frm.Updatetext()
                    End If
L0:
                End If
                ' While printing, the RGB values are written as strings into columns 1 to 3 of
                ' Grid row TabStop. The change is then saved, and the counters and flags are reset
                ' before the redraw.
                If Globals.IsPrinting Then
                    Globals.Grid(Globals.TabStop, 1) = CStr(DrawState.ObjR)
                    Globals.Grid(Globals.TabStop, 2) = CStr(DrawState.ObjG)
                    Globals.Grid(Globals.TabStop, 3) = CStr(DrawState.ObjB)
                    frm.SaveObjChanges()
                    Globals.RecordCount = -1
                    Globals.IsPrinting = False
                    Globals.FontSize = -1
                    Globals.LineSpacing = -1
                    frm.picWattefall.Refresh()
                    ' The focus returns to txtStringD only when PageIndex is 4.
                    If Globals.PageIndex = 4 Then
                        frm.txtStringD.Focus()
                    End If
                End If
                ' After a confirmed colour, focus goes to txtM in every branch, including after
                ' the txtStringD focus above.
                txtM.Focus()
            End If
        End If
    End Sub
End Class
End Namespace
