' Manages text font settings for the active MDI child when that child is a MainForm.
' SaveTextStyleState and ApplyFontChanges share one path. Each takes ActiveMdiChild into
' EncoderState.ActiveScanForm and calls DisactLayers when RuntimeOptions.Dirty is set and
' DoneHyperbola when hyperbola parameters are flagged. Each then turns the Bold and Italic buttons
' into a style number from 0 to 3 and steps it to a style the chosen family offers.
' SaveTextStyleState writes the result, the text colour and the child's RGB labels into
' HeaderLabels slots. ApplyFontChanges writes into the Grid row at TabStop, rebuilds BoxFont,
' saves the child's objects and repaints it.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores the current text style in the shared DrawState and in the HeaderLabels slots, not in
    ''' a Grid row.
    ''' </summary>
    Private Sub SaveTextStyleState()
        EncoderState.ActiveScanForm = ActiveMdiChild
        ' The layer and hyperbola cleanup runs before the MainForm check, so it also happens when
        ' the active child is some other form or there is no child at all; a Nothing child fails
        ' the TypeOf test and the rest is skipped.
        If RuntimeOptions.Dirty = True Then DisactLayers()
        If HyperbolaState.isHypGivenParams = True Then DoneHyperbola()
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim ActiveChildF As MainForm = EncoderState.ActiveScanForm
            Dim FontStyleGr As FontStyle
            ' The four checks cover every Bold/Italic combination and exactly one matches: 0
            ' Regular, 1 Bold, 2 Italic, 3 Bold plus Italic.
            If btnBold.Checked = False And btnItalic.Checked = False Then DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
            If btnBold.Checked = True And btnItalic.Checked = False Then DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
            If btnBold.Checked = False And btnItalic.Checked = True Then DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
            If btnBold.Checked = True And btnItalic.Checked = True Then DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
            DrawState.FontName = cboFont.Text
            ' Nothing here catches a failed FontFamily construction, so an unknown family name in
            ' cboFont throws out of this method; ApplyFontChanges instead catches
            ' ArgumentException and exits.
            Dim fntfam As New FontFamily(DrawState.FontName)
            ' The four blocks run in order, and each tests FontNumber after the earlier blocks may
            ' have changed it. Example: Regular is requested but the family has only Bold, so
            ' block 0 sets 1, and block 1 then confirms Bold and keeps 1. If the family offers
            ' none of the four styles, FontNumber keeps the requested value.
            If DrawState.FontNumber = 0 Then
                If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                    DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                ElseIf fntfam.IsStyleAvailable(FontStyle.Regular) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                        DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                        DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                        DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                    End If
                End If
            End If
            ' Bold fallback order is Regular, then Italic, then Bold plus Italic; a change to 0 is
            ' final because block 0 has already run.
            If DrawState.FontNumber = 1 Then
                If fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                    DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                ElseIf fntfam.IsStyleAvailable(FontStyle.Bold) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                        DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                        DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                        DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                    End If
                End If
            End If
            ' Italic fallback order is Regular, then Bold, then Bold plus Italic.
            If DrawState.FontNumber = 2 Then
                If fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                    DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                        DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                        DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                        DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                    End If
                End If
            End If
            ' The combined style falls back to Regular, then Bold, then Italic; the inner Else and
            ' the two outer Else branches leave the values unchanged.
            If DrawState.FontNumber = 3 Then
                If fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                    DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                        DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                        DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                        DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                    Else
                        'none style is active
                    End If
                Else
                    'none style is active
                End If
            Else
                'none style is active
            End If
            ' The family is only needed for the availability queries above, so it is released
            ' before the labels are written.
            fntfam.Dispose()
            ' Slots 1 to 3 take the text RGB, 4 the combo index, 6 the size, 9 FontStyleNumb, 16
            ' the family name and 5 the resolved style number. Slot 5 is written after the
            ' fallback, so it can differ from what the buttons show.
            App.Globals.HeaderLabels(1) = CStr(DrawState.TextR)
            App.Globals.HeaderLabels(2) = CStr(DrawState.TextG)
            App.Globals.HeaderLabels(3) = CStr(DrawState.TextB)
            ' Color.FromArgb throws ArgumentException if any of TextR, TextG or TextB lies outside
            ' 0 to 255.
            DrawState.TextColor = System.Drawing.Color.FromArgb(DrawState.TextR, DrawState.TextG, DrawState.TextB)
            App.Globals.HeaderLabels(4) = CStr(cboFont.SelectedIndex)
            ' CInt rounds half to even, so a FontSiz of 10.5 is stored as "10" and 11.5 as "12".
            App.Globals.HeaderLabels(6) = CStr(CInt(DrawState.FontSiz))
            App.Globals.HeaderLabels(9) = CStr(CInt(DrawState.FontStyleNumb))
            App.Globals.HeaderLabels(16) = cboFont.Text
            App.Globals.HeaderLabels(5) = CStr(CInt(DrawState.FontNumber))

            ' The child's Red/Green/Blue label texts must be whole numbers in 0 to 255. CInt
            ' throws InvalidCastException on non-numeric text, and FromArgb rejects out-of-range
            ' values.
            DrawState.stR = CInt(ActiveChildF.RedLabel.Text)
            DrawState.stG = CInt(ActiveChildF.GreenLabel.Text)
            DrawState.stB = CInt(ActiveChildF.BlueLabel.Text)
            DrawState.stColor = System.Drawing.Color.FromArgb(DrawState.stR, DrawState.stG, DrawState.stB)
            App.Globals.HeaderLabels(11) = CStr(DrawState.stR)
            App.Globals.HeaderLabels(12) = CStr(DrawState.stG)
            App.Globals.HeaderLabels(13) = CStr(DrawState.stB)
        End If
    End Sub

    ''' <summary>
    ''' Applies the chosen family, style and size to the Grid row selected by App.Globals.TabStop.
    ''' It rebuilds DrawState.BoxFont and repaints the active MainForm.
    ''' </summary>
    Private Sub ApplyFontChanges()
        Dim FontStyleGr As FontStyle
        EncoderState.ActiveScanForm = ActiveMdiChild
        If RuntimeOptions.Dirty = True Then DisactLayers()
        If HyperbolaState.isHypGivenParams = True Then DoneHyperbola()
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim ActiveChildF As MainForm = EncoderState.ActiveScanForm
            If btnBold.Checked = False And btnItalic.Checked = False Then DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
            If btnBold.Checked = True And btnItalic.Checked = False Then DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
            If btnBold.Checked = False And btnItalic.Checked = True Then DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
            If btnBold.Checked = True And btnItalic.Checked = True Then DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
            DrawState.FontName = cboFont.Text
            Dim fntfam As FontFamily = Nothing
            ' An unrecognised family name exits before any Grid cell is written, but
            ' DrawState.FontName and FontNumber have already been overwritten from the controls.
            Try
                fntfam = New FontFamily(DrawState.FontName)
            Catch ex As ArgumentException
                Exit Sub
            End Try
            ' The same four-step fallback as in SaveTextStyleState. Here FontStyleGr matters
            ' because it becomes the style of BoxFont below.
            If DrawState.FontNumber = 0 Then
                If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                    DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                ElseIf fntfam.IsStyleAvailable(FontStyle.Regular) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                        DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                        DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                        DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                    End If
                End If
            End If
            If DrawState.FontNumber = 1 Then
                If fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                    DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                ElseIf fntfam.IsStyleAvailable(FontStyle.Bold) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                        DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                        DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                        DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                    End If
                End If
            End If
            If DrawState.FontNumber = 2 Then
                If fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                    DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                        DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                        DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                        DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                    End If
                End If
            End If
            If DrawState.FontNumber = 3 Then
                If fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = True Then
                    DrawState.FontNumber = 3 : FontStyleGr = FontStyle.Bold Or FontStyle.Italic
                ElseIf fntfam.IsStyleAvailable(FontStyle.Bold Or FontStyle.Italic) = False Then
                    If fntfam.IsStyleAvailable(FontStyle.Regular) = True Then
                        DrawState.FontNumber = 0 : FontStyleGr = FontStyle.Regular
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Bold) = True Then
                        DrawState.FontNumber = 1 : FontStyleGr = FontStyle.Bold
                    ElseIf fntfam.IsStyleAvailable(FontStyle.Italic) = True Then
                        DrawState.FontNumber = 2 : FontStyleGr = FontStyle.Italic
                    Else
                        'none style is active
                    End If
                Else
                    'none style is active
                End If
            Else
                'none style is active
            End If
            fntfam.Dispose()
            ' The Grid columns use the same numbering as the HeaderLabels slots: 4 is the combo
            ' index, 16 the family name, 5 the resolved style and 6 the size.
            App.Globals.Grid(App.Globals.TabStop, 4) = CStr(cboFont.SelectedIndex)
            App.Globals.Grid(App.Globals.TabStop, 16) = cboFont.Text
            App.Globals.Grid(App.Globals.TabStop, 5) = CStr(CInt(DrawState.FontNumber))

            ' SelectedIndex is -1 when the combo text matches no list item, so FontFamilyNum can
            ' become -1.
            DrawState.FontFamilyNum = CShort(cboFont.SelectedIndex)

            Dim afsize As Integer
            Try
                ' The text is converted implicitly. Non-numeric text raises InvalidCastException
                ' and exits after columns 4, 16 and 5 are already updated. "12.5" becomes 12
                ' through half-to-even rounding.
                afsize = txtFSize.Text
            Catch ex As InvalidCastException
                Exit Sub
            End Try
            ' A size of zero or less is rejected here, because the Font constructor throws on a
            ' non-positive em size. Column 6 and BoxFont keep their previous values.
            If afsize <= 0 Then Exit Sub
            ' The raw box text is stored, so "12.5" goes into the Grid as written while the font
            ' uses 12.
            App.Globals.Grid(App.Globals.TabStop, 6) = txtFSize.Text
            ' The font takes the style chosen by the fallback, not necessarily the one the buttons
            ' show. If the family offers no listed style, the toggled style is used and the
            ' constructor may throw.
            DrawState.BoxFont = New Font(DrawState.FontName, afsize, FontStyleGr)

            ' The child saves its objects only after BoxFont holds the new font. The globals are
            ' then reset to -1 or False before picWattefall is refreshed, so the repaint sees the
            ' reset values.
            ActiveChildF.SaveObjChanges()
            App.Globals.RecordCount = -1
            App.Globals.IsPrinting = False
            App.Globals.FontSize = -1
            App.Globals.LineSpacing = -1
            ActiveChildF.picWattefall.Refresh()
        End If
    End Sub

#Region "Alternative Globials Command"

    ''' <summary>
    ''' Builds BoxFont from DrawState's name, size and FontStyleGr. If construction fails, it flips
    ''' the buttons between Regular and Bold and records that style, but it does not retry, so
    ''' BoxFont keeps its earlier value.
    ''' </summary>
    Private Sub CreateFontFromStyle()
        Dim hstl As FontStyle
        hstl = DrawState.FontStyleGr
        ' Any exception from the Font constructor jumps to err7. On success the method leaves
        ' through the first Exit Sub.
        On Error GoTo err7
        DrawState.BoxFont = New Font(DrawState.FontName, DrawState.FontSiz, DrawState.FontStyleGr)
        Exit Sub
err7:
        ' hstl holds the requested style at this point, so Regular falls back to Bold and Bold
        ' falls back to Regular.
        If hstl = FontStyle.Regular Then
            btnBold.Checked = True
            btnItalic.Checked = False
            DrawState.FontNumber = 1
            DrawState.FontStyleGr = FontStyle.Bold
        End If
        ' Regular has already been switched to Bold above, so this test also matches on that path
        ' and resets the style to Regular. The net effect for a failed Regular font is Regular
        ' with both buttons cleared.
        If hstl = FontStyle.Bold Then
            btnBold.Checked = False
            btnItalic.Checked = False
            DrawState.FontNumber = 0
            DrawState.FontStyleGr = FontStyle.Regular
        End If
        Exit Sub

    End Sub

    Private Sub HandleEmptyEvent1(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleEmptyEvent2(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleEmptyEvent3(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleEmptyEvent4(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
#End Region

    ''' <summary>
    ''' Switches the active MainForm to the curve drawing tool, shown by gTypesOfLines 3 and
    ''' bPenCurves True. It unchecks every shape menu item including Curves, clears the outline
    ''' image and stops tmrString if it is running. Here the layer and hyperbola cleanup runs only
    ''' when the child is a MainForm.
    ''' </summary>
    Public Sub CallArrow()
        EncoderState.ActiveScanForm = ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            If RuntimeOptions.Dirty = True Then DisactLayers()
            If HyperbolaState.isHypGivenParams = True Then DoneHyperbola()
            Dim ActiveChildF As MainForm = EncoderState.ActiveScanForm
            CurvesToolStripMenuItem.Checked = False
            DrawState.gTypesOfLines = 3
            DrawState.bPenCurves = True
            LineToolStripMenuItem.Checked = False
            EToolStripMenuItem.Checked = False
            RectangleToolStripMenuItem.Checked = False
            tsObjectsOutlineType.Image = Nothing
            If ActiveChildF.tmrString.Enabled = True Then
                ActiveChildF.tmrString.Enabled = False
            End If
        End If
    End Sub

    Private Sub OnPicColorPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picColor.Paint
        Dim g As Graphics = e.Graphics
        ' Width and height are one less than the control because DrawRectangle paints one pixel
        ' past its right and bottom edges; without the subtraction those sides would fall outside
        ' the control.
        Dim r As Rectangle = New Rectangle(0, 0, picColor.Width - 1, picColor.Height - 1)
        g.DrawRectangle(Pens.Black, r)
    End Sub
    Private Sub OnPicColor2Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picColor2.Paint
        Dim g As Graphics = e.Graphics
        Dim r As Rectangle = New Rectangle(0, 0, picColor2.Width - 1, picColor2.Height - 1)
        g.DrawRectangle(Pens.Black, r)
    End Sub
    Private Sub HandleEmptyEvent5(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub HandleEmptyEvent6(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Any refresh request simply opens the marker dialog.
    ''' </summary>
    Private Sub OnRefreshRequested(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OpenMarkerDialog()
    End Sub

End Class
End Namespace
