' Event handlers on the MDI parent that act on the active MDI child when it is a MainForm, reading
' its labels and writing the shared modules EncoderState, DrawState, RuntimeOptions, AppSettings3
' and StatusMessages before opening dialogs or forms. Most handlers first store ActiveMdiChild in
' EncoderState.ActiveScanForm and check its type before casting, so they do nothing when no
' MainForm is active. Messages come from StringTable.DecodeString by numeric id, and
' StatusMessages turns one into display text when StatusText is set, Show2 is called and Value2 is
' read. PaintRuler draws a depth scale with three tick labels and a header onto picIcon.
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies cboFont's index, not txtFSize's, into DrawState.cFont, then ends pending layer and
    ''' hyperbola work before any early exit.
    ''' </summary>
    Private Sub ActivateChildForm(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFSize.SelectedIndexChanged
        ' Any runtime error jumps to errhand at the end, so the handler returns silently with
        ' whatever state changes had already been made.
        On Error GoTo errhand
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            DrawState.cFont = cboFont.SelectedIndex
            If RuntimeOptions.Dirty Then DisactLayers()
            If HyperbolaState.Hperbola_done Then
                DoneHyperbola()
            End If
            ' DrawMode 7 with TabStop -1 only shows a message; the Dirty and hyperbola steps above
            ' have already run by then.
            If DrawState.DrawMode = 7 And App.Globals.TabStop = -1 Then
                MsgBox(StringTable.DecodeString(56604))
                Exit Sub
            End If
            ' While printing, ApplyFontChanges replaces the DrawMode 4 text update, so the
            ' IsPrinting = False test below always holds when it is reached.
            If App.Globals.IsPrinting Then
                ApplyFontChanges()
                Exit Sub
            End If
            If App.Globals.IsPrinting = False And DrawState.DrawMode = 4 Then
                If App.Globals.HeaderLabels(17) = StringTable.DecodeString(11732) Then W.Updatetext()

            End If
        End If
        Exit Sub
errhand:
    End Sub

    Private Sub OnLoadPlaceholder(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ShowGpsSettings(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbGooglE.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            W.GetGlobalSettings()
            W.lblDistCalc.Text = StringTable.DecodeString(12172)
            ' IsReady is set False or True only when lblUSEGPS matches one of two strings; any
            ' other text leaves the value from an earlier call.
            If W.lblUSEGPS.Text = StringTable.DecodeString(12172) Then
                AppSettings3.IsReady = False
            End If
            If W.lblUSEGPS.Text = StringTable.DecodeString(9950) Then
                AppSettings3.IsReady = True
            End If
            If AppSettings3.IsReady = False Then
                StatusMessages.StatusText = StringTable.DecodeString(27165)
                Call StatusMessages.Show2()
                Dim X1 As MsgBoxResult = MsgBox(StatusMessages.Value2)
            Else
                W.lblShowGoogl.Text = StringTable.DecodeString(9950)
                ' The string is prepared before UserGoogle is shown with this form as its owner.
                W.GetStringToGoogleEarth()

                UserGoogle.Show(Me)
            End If

        End If
    End Sub

    Private Sub ShowScaleDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsTime2Dist.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            W.GetGlobalSettings()
            ' Under late conversion the label text is compared as a number, so "2" takes the
            ' message branch and "1" or "0" opens dlgTimeDist modally; text that cannot convert
            ' raises an exception, and this handler has no error trap.
            If W.lblScMet.Text > 1 Then

                ' Two messages are built in turn, kept in PreviousMessage and LastMessage, then
                ' joined with a separator string into one box.
                StatusMessages.StatusText = StringTable.DecodeString(56701)
                Call StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = StringTable.DecodeString(56716)
                Call StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                W.lblDistCalc.Text = StringTable.DecodeString(12172)
                MsgBox(StatusMessages.PreviousMessage & StringTable.DecodeString(11990) & StatusMessages.LastMessage)
            Else
                Dim S2 As DialogResult = dlgTimeDist.ShowDialog
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same flow as ShowScaleDialog but without GetGlobalSettings or the lblDistCalc reset, so
    ''' lblScMet is read as it currently stands.
    ''' </summary>
    Private Sub ConfirmScaleAndShow(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SdfgsToolStripMenuItem.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            If W.lblScMet.Text > 1 Then

                StatusMessages.StatusText = StringTable.DecodeString(56701)
                Call StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = StringTable.DecodeString(56716)
                Call StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                Dim X2 As MsgBoxResult = MsgBox(StatusMessages.PreviousMessage & StringTable.DecodeString(11990) & StatusMessages.LastMessage)
            Else
                Dim S2 As DialogResult = dlgTimeDist.ShowDialog

            End If

        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause here; its body matches ShowGoogleEarthView.
    ''' </summary>
    Private Sub ShowGoogleEarthForm(ByVal sender As System.Object, ByVal e As System.EventArgs)
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            W.lblShowGoogl.Text = StringTable.DecodeString(9950)
            UserGoogle.Show(Me)

        End If
    End Sub

    ''' <summary>
    ''' Unlike ShowGpsSettings, this skips the readiness check and GetStringToGoogleEarth before
    ''' showing UserGoogle.
    ''' </summary>
    Private Sub ShowGoogleEarthView(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoogleEarthToolStripMenuItem.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            W.lblShowGoogl.Text = StringTable.DecodeString(9950)
            UserGoogle.Show(Me)

        End If
    End Sub

    Private Sub tsLineType_ButtonClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsLineType.ButtonClick

    End Sub

    Private Sub CheckDrawingForms(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim nWnds As Integer = My.Application.OpenForms.Count
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        Dim Wf As MainForm
        Dim n As Integer

        ' Walks OpenForms from the last index down to 0; each MDI child that is a MainForm with a
        ' matching lblDrawing shows its caption, and ActiveScanForm ends up holding the last MDI
        ' child visited, not the active one.
        For n = My.Application.OpenForms.Count - 1 To 0 Step -1
            If My.Application.OpenForms(n).IsMdiChild Then

                EncoderState.ActiveScanForm = My.Application.OpenForms(n)
                If TypeOf EncoderState.ActiveScanForm Is MainForm Then
                    Wf = EncoderState.ActiveScanForm
                    If Wf.lblDrawing.Text = StringTable.DecodeString(9950) Then
                        Dim RW As MsgBoxResult = MsgBox(Wf.Text)
                    End If
                End If

            End If
        Next


    End Sub

    ''' <summary>
    ''' Both globals are set to -1 before CallArrayObject runs.
    ''' </summary>
    Private Sub ResetLayerIndices(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ArrowToolStripMenuItem.Click
        App.Globals.LineSpacing = -1
        App.Globals.FontSize = -1
        CallArrayObject()

    End Sub

    Private Sub OnResizePlaceholder(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub OnClosePlaceholder(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub picIcon_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles picIcon.Click


    End Sub

    ''' <summary>
    ''' Layout uses 20 px side margins: for a 240x140 picIcon, W=200 and H=100, the image spans x 20
    ''' to 220 and y 30 to 130, and 5 px ticks rise at x 20, 119 and 219.
    ''' </summary>
    Private Sub PaintRuler(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picIcon.Paint
        On Error GoTo errorhandler
        Dim myPen As Pen
        myPen = New Pen(Color.Black, 3)
        ' Captured before the Short94 override, so the header shows the earlier Factor26.
        Dim DecDepthF2 As Single = EncoderState.Factor26
        ' The copy writes back into shared EncoderState, so later paints and other readers see
        ' Factor29 and Factor30 in Factor25 and Factor26.
        If EncoderState.Short94 = 1 Then
            EncoderState.Factor25 = EncoderState.Factor29
            EncoderState.Factor26 = EncoderState.Factor30
        End If
        Dim DecDepthF1 As Single = EncoderState.Factor25
        Dim DecDepthF_E2 As Single = EncoderState.Factor26
        Dim sMsg As String
        Dim W, H As Single
        Dim W_met As Single = 20
        Dim H_met As Single = 30

        H = picIcon.Height - 40
        W = picIcon.Width - 40
        e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        e.Graphics.DrawImage(PaletteAssets.BaseBitmap, W_met, H_met, W, H)

        e.Graphics.DrawLine(myPen, W_met, H_met, W_met, H_met - 5)
        e.Graphics.DrawLine(myPen, W_met + W - 1, H_met, W_met + W - 1, H_met - 5)
        e.Graphics.DrawLine(myPen, W_met + W / 2 - 1, H_met, W_met + W / 2 - 1, H_met - 5)

        sMsg = Format(DecDepthF1, StringTable.DecodeString(56731)).ToString
        Dim fnt As New System.Drawing.Font(StringTable.DecodeString(3078), 8, FontStyle.Regular)
        ' The 1x1 bitmap only supplies a Graphics object for MeasureString, independent of the
        ' paint surface.
        Dim bmp As Bitmap = New Bitmap(1, 1,
             Imaging.PixelFormat.Format32bppArgb)

        Dim gfx As Graphics = Graphics.FromImage(bmp)
        Dim txtSize As SizeF = gfx.MeasureString(sMsg, fnt)
        ' Assigning Single to Short rounds to the nearest whole number, with halves going to the
        ' even value.
        Dim fntHeight As Short = txtSize.Height, fntWidth As Short = txtSize.Width
        ' Centres the Factor25 label on the right tick, with its bottom at y 25, just above the
        ' tick top.
        Dim newX As Integer = W_met + W - 1 - fntWidth / 2
        Dim newY As Integer = H_met - 5 - fntHeight
        e.Graphics.DrawString(sMsg, fnt, Brushes.Black, New Point(newX, newY))


        sMsg = Format(DecDepthF_E2, StringTable.DecodeString(56731)).ToString
        bmp = New Bitmap(1, 1,
         Imaging.PixelFormat.Format32bppArgb)

        gfx = Graphics.FromImage(bmp)
        txtSize = gfx.MeasureString(sMsg, fnt)
        fntHeight = txtSize.Height
        fntWidth = txtSize.Width
        ' Centres the Factor26 label on the left tick; newY is kept, so all three labels share the
        ' row computed from the first label's height.
        newX = W_met - fntWidth / 2
        newY = newY
        e.Graphics.DrawString(sMsg, fnt, Brushes.Black, New Point(newX, newY))
        Dim DecDepthF_Mid As Single
        ' Midpoint of the two end values: with F1=10 and E2=2 this gives (10-2)/2+2 = 6.
        DecDepthF_Mid = (DecDepthF1 - DecDepthF_E2) / 2 + DecDepthF_E2
        sMsg = Format(DecDepthF_Mid, StringTable.DecodeString(56731)).ToString
        bmp = New Bitmap(1, 1,
             Imaging.PixelFormat.Format32bppArgb)

        gfx = Graphics.FromImage(bmp)
        txtSize = gfx.MeasureString(sMsg, fnt)
        fntHeight = txtSize.Height
        fntWidth = txtSize.Width
        newX = W_met + W / 2 - 1 - fntWidth / 2
        newY = newY
        e.Graphics.DrawString(sMsg, fnt, Brushes.Black, New Point(newX, newY))

        Dim x1 As Single, x2 As Single
        Dim y1 As Single, y2 As Single

        x1 = W_met
        x2 = W_met + W - 1
        y1 = H_met
        y2 = y1 + H
        ' The border is drawn after the image, so it covers the image edges.
        e.Graphics.DrawLine(myPen, x1, y1, x2, y1)
        e.Graphics.DrawLine(myPen, x1, y2, x2, y2)
        e.Graphics.DrawLine(myPen, x1, y1, x1, y2)
        e.Graphics.DrawLine(myPen, x2, y1, x2, y2)

        Dim s1 As String
        ' Short78 picks the prefix; the value and suffix use the same format and suffix strings in
        ' both branches.
        If EncoderState.Short78 = 1 Then
            s1 = StringTable.DecodeString(56742) & Format(DecDepthF2, StringTable.DecodeString(56731)).ToString & StringTable.DecodeString(56801)
        Else
            s1 = StringTable.DecodeString(56808) & Format(DecDepthF2, StringTable.DecodeString(56731)).ToString & StringTable.DecodeString(56801)
        End If

        bmp = New Bitmap(1, 1,
           Imaging.PixelFormat.Format32bppArgb)
        Dim fnt2 As New System.Drawing.Font(StringTable.DecodeString(3078), 9, FontStyle.Regular)
        sMsg = s1.ToString
        gfx = Graphics.FromImage(bmp)
        txtSize = gfx.MeasureString(sMsg, fnt)
        fntHeight = txtSize.Height
        fntWidth = txtSize.Width
        ' The header is measured and drawn with the size 8 font, centred over the middle tick at y
        ' 2.
        newX = W_met + W / 2 - 1 - fntWidth / 2
        newY = 2
        e.Graphics.DrawString(sMsg, fnt, Brushes.Black, New Point(newX, newY))

' Normal completion falls into this label and exits; an error midway stops drawing, leaving a
' partial ruler.
errorhandler:
        Exit Sub

    End Sub

    Private Sub OnPaintPlaceholder(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub OpenFileSettings(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordinatesToolStripMenuItem.Click
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            ' CShort fails on non-numeric text or values outside -32768 to 32767, before the timer
            ' is touched.
            AppSettings3.Range = CShort(W.lblUpD.Text)
            ' tmrString is disabled before GPSPos opens modally and is not re-enabled in this
            ' method.
            W.tmrString.Enabled = False
            AppSettings3.Description = W.lblOpenFile.Text
            GPSPos.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Has no Handles clause here; it calls DonTDraw, restores the waterfall layout if
    ''' RuntimeOptions.Closed is set, then flips a section-removal mode.
    ''' </summary>
    Private Sub ToggleRemoveSection(ByVal sender As Object, ByVal e As System.EventArgs)
        EncoderState.ActiveScanForm = Me.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim W As MainForm
            W = EncoderState.ActiveScanForm
            DonTDraw()
            If RuntimeOptions.Closed Then
                RuntimeOptions.Closed = False
                RuntimeOptions.Dropped = False
                RuntimeOptions.Locked = True
                W.lblLayerFile.Visible = False
                ' Matching picWattefall's height to PictureBox1 comes before ResizeMe, the layer
                ' panels are hidden, and then ChangeView and the refresh run.
                W.picWattefall.Height = W.PictureBox1.Height
                W.ResizeMe()
                W.SplitContainer1.Refresh()
                W.picLayers.Visible = False
                W.picLayerG.Visible = False
                W.Llayers.Visible = False
                W.Rlayers.Visible = False
                W.ChangeView()
                W.picWattefall.Refresh()
            End If
            ' The button text holds the mode: Prefix means idle and Suffix means active; ElseIf
            ' flips it once per call, and any other text leaves everything unchanged.
            If RemoveSection_b.Text = RuntimeOptions.Prefix Then
                GetSelectedLayer_Index()
                RemoveSection_b.Text = RuntimeOptions.Suffix
                ' Entering the mode stores the selected layer index, sets Anchor to -100, sets
                ' Ready and Connected, and disables the button and layer controls.
                RuntimeOptions.Anchor = -100
                RuntimeOptions.Ready = True
                RemoveSection_b.Enabled = False
                btnAddLayer.Enabled = False
                cmbLayersN.Enabled = False
                W.picWattefall.Cursor = Cursors.SizeWE
                RuntimeOptions.Connected = True
                RuntimeOptions.Failed = False
                Dim b As Boolean
                b = txtM.Focus()

            ElseIf RemoveSection_b.Text = RuntimeOptions.Suffix Then
                ' Leaving the mode restores the Prefix text, clears Ready and Connected,
                ' re-enables the controls and resets the cursor.
                RemoveSection_b.Text = RuntimeOptions.Prefix
                RuntimeOptions.Ready = False
                RemoveSection_b.Enabled = True
                RuntimeOptions.Connected = False
                btnAddLayer.Enabled = True
                cmbLayersN.Enabled = True
                W.picWattefall.Cursor = Cursors.Default
                Dim B As Boolean
                B = txtM.Focus()
            End If
        End If
    End Sub

    Private Sub OnSelectPlaceholder(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Empty handler; clicking cmbLayerMode runs nothing here.
    ''' </summary>
    Private Sub cmbLayerMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLayerMode.Click
    End Sub
End Class
End Namespace
