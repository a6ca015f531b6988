' Updatetext reads text settings from the parent form's size, font, bold and italic controls and
' from this form's colour labels. It stores them in DrawState, copies them as strings into
' Globals.HeaderLabels, and builds the font and two brushes. It then clears and focuses the input
' box and enables tmrString. The GOffsetTimer tick switches the parent form into object mode with
' the outline tool checked, sets the default file name, loads objects from file and redraws
' picWattefall.
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

#Region "Updates"
    Public Sub Updatetext()

        ' CShort throws if the size box is empty or not a number.
        ' New Font below throws for a size of 0 or less. Either way no text is started.
        If Not IsNumeric(My.Forms.MDIParent1.txtFSize.Text) OrElse CShort(My.Forms.MDIParent1.txtFSize.Text) <= 0 Then Exit Sub
        ' The size is parsed a second time here; the guard above has already ensured it is a
        ' positive number.
        DrawState.CurrentFontSise = CShort(My.Forms.MDIParent1.txtFSize.Text)
        ' Slot 0 is always "4" on this path. Slots 1-3 hold the fore colour, 5 the style code, 6
        ' the size, 11-13 the back colour and 16 the font name.
        Globals.HeaderLabels(0) = CStr(4)
        Globals.HeaderLabels(4) = CStr(My.Forms.MDIParent1.cboFont.SelectedIndex)
        ' CInt throws on non-numeric label text, and FromArgb throws for any channel outside 0 to
        ' 255. Either failure comes after the size guard, so earlier HeaderLabels slots may
        ' already be overwritten.
        DrawState.ForeOr = CInt(Me.OffsetRedLabel.Text)
        DrawState.ForeOg = CInt(Me.OffsetGreenLabel.Text)
        ' The blue fore component is read from ObjectLabel.
        DrawState.ForeOb = CInt(Me.ObjectLabel.Text)
        Globals.HeaderLabels(1) = CStr(DrawState.ForeOr)
        Globals.HeaderLabels(2) = CStr(DrawState.ForeOg)
        Globals.HeaderLabels(3) = CStr(DrawState.ForeOb)
        DrawState.CurrentTextFore = Drawing.Color.FromArgb(DrawState.ForeOr, DrawState.ForeOg, DrawState.ForeOb)
        Globals.HeaderLabels(6) = CStr(DrawState.CurrentFontSise)
        Globals.HeaderLabels(14) = CStr(Me.picWattefall.Width)   'Width
        ' Slot 9 is written again from BackLighting further down.
        Globals.HeaderLabels(9) = CStr(DrawState.BackLighting)
        Globals.HeaderLabels(16) = My.Forms.MDIParent1.cboFont.Text
        DrawState.strSCRFontName = My.Forms.MDIParent1.cboFont.Text
        ' Constructing the FontFamily throws ArgumentException when no installed family has this
        ' name. That stops the method before the style, font or brushes change.
        Dim myF As New FontFamily(DrawState.strSCRFontName)
        myF.Dispose()

        ' The four tests cover every bold/italic combination, so exactly one runs. The code is
        ' bold plus twice italic; for example, both checked gives 3.
        If My.Forms.MDIParent1.btnBold.Checked = False And My.Forms.MDIParent1.btnItalic.Checked = False Then
            DrawState.FontStyleLine = 0
            DrawState.CurrentFontStyle = FontStyle.Regular
        End If
        If My.Forms.MDIParent1.btnBold.Checked = True And My.Forms.MDIParent1.btnItalic.Checked = False Then
            DrawState.FontStyleLine = 1
            DrawState.CurrentFontStyle = FontStyle.Bold
        End If
        If My.Forms.MDIParent1.btnBold.Checked = False And My.Forms.MDIParent1.btnItalic.Checked = True Then
            DrawState.FontStyleLine = 2
            DrawState.CurrentFontStyle = FontStyle.Italic
        End If
        If My.Forms.MDIParent1.btnBold.Checked = True And My.Forms.MDIParent1.btnItalic.Checked = True Then
            DrawState.FontStyleLine = 3
            DrawState.CurrentFontStyle = FontStyle.Italic Or FontStyle.Bold
        End If

        Globals.HeaderLabels(5) = CStr(DrawState.FontStyleLine)

        ApplyFontStyle()
        DrawState.CurrentFontS = New Font(DrawState.strSCRFontName, DrawState.CurrentFontSise,
                             DrawState.CurrentFontStyle)

        DrawState.OR1 = CInt(Me.RedLabel.Text)
        DrawState.OG1 = CInt(Me.GreenLabel.Text)
        DrawState.OB1 = CInt(Me.BlueLabel.Text)

        DrawState.CurrentTextBack = Drawing.Color.FromArgb(DrawState.OR1, DrawState.OG1, DrawState.OB1)

        Globals.HeaderLabels(11) = CStr(DrawState.OR1)
        Globals.HeaderLabels(12) = CStr(DrawState.OG1)
        Globals.HeaderLabels(13) = CStr(DrawState.OB1)
        ' Any BackLighting other than 1 is stored as "0", so slot 9 only ever holds "0" or "1".
        If DrawState.BackLighting = 1 Then
            Globals.HeaderLabels(9) = CStr(1)
        Else
            Globals.HeaderLabels(9) = CStr(0)

        End If

        DrawState.myForeBrush = New SolidBrush(DrawState.CurrentTextFore)
        DrawState.myBackBrush = New SolidBrush(DrawState.CurrentTextBack)
        Me.lblNewString.Text = ""
        Me.lblNewString.Font = DrawState.CurrentFontS
        ' The timer is enabled last, after the font and both brushes are ready and the entry box
        ' is empty.
        DrawState.NewDrawing = True
        Me.txtStringD.Text = ""
        Dim Zx As Boolean = Me.txtStringD.Focus
        Me.tmrString.Enabled = True

    End Sub
#End Region
    Private Sub OnObjectLoadTimerTick(ByVal sender As System.Object, ByVal e_ As System.EventArgs) Handles GOffsetTimer.Tick

        ' Disabling first makes the body run once per enabling of the timer.
        Me.GOffsetTimer.Enabled = False
        Globals.FontSize = -1
        My.Forms.MDIParent1.InObjectMode()
        My.Forms.MDIParent1.ToolStrip3.Visible = True
        DrawState.IsDrawingMode = True
        Me.lblDrawing.Text = StringTable.DecodeString(9950)

        DrawState.G_OF = True
        Globals.IsDirty = False
        Dim Z1 As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Personal)

        ' The decoded suffix is appended by plain concatenation, with no path separator added.
        Globals.FileName = Z1 + StringTable.DecodeString(22125)

        My.Forms.MDIParent1.tsCallShaps.Visible = True
        My.Forms.MDIParent1.tsCallOutLine.Visible = True
        My.Forms.MDIParent1.tsCallText.Visible = True
        My.Forms.MDIParent1.tbnNone.Visible = True
        My.Forms.MDIParent1.CallOutlines()
        Globals.IsPrinting = False
        Me.picWattefall.Refresh()

        ' Outline is checked and the other three tools unchecked before CallCurveOutLIne runs.
        My.Forms.MDIParent1.tsCallOutLine.Checked = True
        My.Forms.MDIParent1.tsCallShaps.Checked = False
        My.Forms.MDIParent1.tsCallText.Checked = False
        My.Forms.MDIParent1.tbnNone.Checked = False
        My.Forms.MDIParent1.CallCurveOutLIne()

        Dim Z2 As Boolean = My.Forms.MDIParent1.txtM.Focus
        ' IsReadOnly is set before the objects are read, and IsInitialized is cleared afterwards;
        ' the refresh then draws what was loaded.
        Globals.IsReadOnly = True
        ReadOjectsFromFile()
        Globals.IsInitialized = False
        Me.picWattefall.Refresh()
        GOffsetTimer.Enabled = False
        Me.Cursor = Cursors.Default

    End Sub

    Private Sub picWattefall_MouseCaptureChanged(ByVal sender As System.Object, ByVal e_ As System.EventArgs) Handles picWattefall.MouseCaptureChanged

    End Sub

    Private Sub ClearDistanceToolButton(ByVal sender As System.Object, ByVal e_ As System.EventArgs) Handles lblDistCalc.TextChanged

        ' ToolStripButton5 is unchecked only when the new text equals this decoded string exactly.
        If Me.lblDistCalc.Text = StringTable.DecodeString(12172) Then
            My.Forms.MDIParent1.ToolStripButton5.Checked = False
        End If

    End Sub

    Private Sub picWattefall_DragLeave(ByVal sender As System.Object, ByVal e_ As System.EventArgs) Handles picWattefall.DragLeave

    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit dispose, before the base form
        ' cleans up.
        If disposing AndAlso _components IsNot Nothing Then _components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
