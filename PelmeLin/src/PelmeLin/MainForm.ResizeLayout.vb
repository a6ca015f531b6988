' Lays out the main form's panes whenever the window is resized. ResizeMe sizes and positions the
' waterfall picture, the A-scan picture, the rulers and the palettes according to _displayMode,
' RuntimeOptions.Closed and _ascanDisplayMode. It also stores sizes derived from that layout in
' fields such as PixelScale, _endFrame, _frameStep, _ampScale, _ampOffset, _ascanBitmap and
' _gridMargin. HandleFormResize runs on Resize, flags the A-scan for redraw when _windowSize has
' reached _sampleCount3, and then calls ResizeMe. The Shown and SizeChanged handlers copy label
' text into EncoderState.Factor17 and EncoderState.Factor15.
Imports System.Drawing.Bitmap
Imports System.Drawing.Imaging
Imports System.GC
Imports ICSharpCode.SharpZipLib.Zip
Imports Infragistics.Win
Imports Infragistics.Win.UltraWinEditors
Imports MathLibX
Imports System.Drawing.Drawing2D
Imports Infragistics.Win.UltraWinTree
Imports QlmLicenseLib
Imports Infragistics.Win.UltraWinExplorerBar
Imports App

Namespace PelmeLin
Partial Public Class MainForm
    Inherits System.Windows.Forms.Form

    Public Sub ResizeMe()

        ' In the closed layout the waterfall height is set first, so the sizes derived below
        ' already use it; a form 800 pixels high gives a waterfall 280 pixels high.
        If RuntimeOptions.Closed Then
            picWattefall.Height = Me.Height * 0.35
        End If

        lblDistCalc.Text = 0
        If _displayMode <> 2 Then
            picPalVert.Visible = False
            HSTrace.Visible = False
            ' The waterfall leaves a margin equal to its left offset on each side plus 10 pixels;
            ' with Panel1 600 wide and Left 20, the width is 550.
            picWattefall.Width = SplitContainer1.Panel1.Width - picWattefall.Left * 2 - 10
            ' The scale, end frame and frame step come straight from the new picture width and
            ' height, so they change on every resize.
            PixelScale = picWattefall.Width
            _endFrame = picWattefall.Width
            _frameStep = picWattefall.Height
            _lastWattefallHeight = picWattefall.Height
            picAscan.Top = picWattefall.Top
            picAscan.Height = picWattefall.Height
            picAscan.Left = 20
            picAscan.Width = SplitContainer1.Panel2.Width - picAscan.Left * 2
            Ruler_Left.Refresh()
            ' The left ruler reaches 12 pixels above the waterfall and 10 pixels below it.
            Ruler_Left.Height = picWattefall.Height + 22
            Ruler_Left.Top = picWattefall.Top - 12
            picPalette.Top = picAscan.Top + picAscan.Height + 5
            Ruler_Right.Height = Ruler_Left.Height
            Ruler_Right.Top = picWattefall.Top - 12
            Ruler_Right.Width = 45




            ' The right ruler sits flush against the waterfall's right edge.
            Ruler_Right.Left = picWattefall.Left + picWattefall.Width
            G_Ruler.Width = picWattefall.Width + 30
            G_Ruler.Left = (picWattefall.Left - 15)

            PalettePicture.Top = picWattefall.Top + picWattefall.Height + HorizontalScroll.Height + 8
            ' The palette is half the waterfall width, capped at 256 and centred on the form; a
            ' 550 waterfall gives 275, which is capped to 256, and a form 1000 wide then gives
            ' Left 372.
            PalettePicture.Width = picWattefall.Width / 2
            If PalettePicture.Width > 256 Then PalettePicture.Width = 256
            PalettePicture.Left = (Me.Width / 2) - (PalettePicture.Width / 2)
            G_Ruler.Refresh()
            picWattefall.Refresh()
            SplitContainer1.Refresh()
            If _displayMode = 0 Then
                If _ascanDisplayMode = 0 Then
                    picAscan.Width = SplitContainer1.Panel2.Width - picAscan.Left * 2
                    picPalette.Left = picAscan.Left
                    picPalette.Width = picAscan.Width
                    picPalette.Height = HorizontalScroll.Height
                    picPalette.Top = picAscan.Top + picAscan.Height + 5
                End If
            End If

            RuntimeOptions.Anchor = -100
            ' Labels are placed again only while HypLabel shows this exact text; mode 0 uses
            ' PutLabel, mode 1 uses PutLabel_Line, and any other mode places none.
            If HypLabel.Text = "فرازمند شده" Then
                If HyperbolaState.CurrentMode = 0 Then PutLabel()
                If HyperbolaState.CurrentMode = 1 Then PutLabel_Line()


            End If


        End If

        ' The closed layout stacks picLayerG under the waterfall and picLayers under picLayerG,
        ' and picLayers gets the waterfall's height.
        If RuntimeOptions.Closed Then
            picWattefall.Height = Me.Height * 0.35
            Pal_Ruller.Visible = False
            PalettePicture.Visible = False
            picLayerG.Top = picWattefall.Height + picWattefall.Top + 5
            picLayerG.Left = G_Ruler.Left
            picLayerG.Width = G_Ruler.Width

            picLayers.Width = picWattefall.Width
            picLayers.Left = picWattefall.Left
            picLayers.Top = picLayerG.Height + picLayerG.Top
            picLayers.Height = picWattefall.Height



            Llayers.Height = picLayers.Height + 22
            Llayers.Top = picLayers.Top - 12
            Llayers.Left = Ruler_Left.Left
            Llayers.Width = Ruler_Left.Width
            Rlayers.Height = picLayers.Height + 22
            Rlayers.Top = Llayers.Top
            Rlayers.Width = 45
            Rlayers.Left = Ruler_Right.Left
            Llayers.Refresh()
            Rlayers.Refresh()



            picLayers.Refresh()
            ' The amplitude scale and offset follow the layers picture's height and width.
            _ampScale = picLayers.Height
            _ampOffset = picLayers.Width
            HorizontalScroll.Top = picLayers.Top + picLayers.Height + 2
            lblLayerFile.Left = picLayers.Left
            lblLayerFile.Top = picLayers.Top + picLayers.Height + HorizontalScroll.Height
            lblLayerFile.Visible = True
            picLayers.Refresh()
            picWattefall.Refresh()

            SplitContainer1.Refresh()
            RuntimeOptions.Anchor = -100
            If HypLabel.Text = "فرازمند شده" Then
                If HyperbolaState.CurrentMode = 0 Then PutLabel()
                If HyperbolaState.CurrentMode = 1 Then PutLabel_Line()
            End If

        End If

        ' Mode 2 places a 24-pixel vertical palette 5 pixels to the right of the A-scan, at the
        ' same height.
        If _displayMode = 2 Then

            picPalVert.Top = picAscan.Top
            picPalVert.Left = picAscan.Left + picAscan.Width + 5
            picPalVert.Width = 24
            picPalVert.Height = picAscan.Height

            If EncoderState.ByteCode03 = 1 Then picPalVert.Visible = True Else picPalVert.Visible = False
            picPalette.Visible = False
            HSTrace.Left = picAscan.Left
            HSTrace.Width = picAscan.Width
            HSTrace.Top = SplitContainer1.Panel2.Height - HSTrace.Height - 10
            picAscan.Refresh()
            SplitContainer1.Panel2.Refresh()
            _ascanWidth = picAscan.Width
            ' The previous bitmap is disposed before it is replaced, which frees its GDI resources
            ' on each resize.
            If _ascanBitmap IsNot Nothing Then _ascanBitmap.Dispose()
            _ascanBitmap = New Bitmap(picAscan.Width, picAscan.Height)
            Dim i As Short
            Dim hh, ww As Short
            hh = _ascanBitmap.Height()
            ww = _ascanBitmap.Width()
            ' The captured height is lowered to a multiple of 4 by at most three steps; 303
            ' becomes 300.
            If hh / 4 <> Fix(hh / 4) Then
                For i = 0 To 20
                    hh = hh - 1
                    If hh / 4 = Fix(hh / 4) Then Exit For
                Next
            End If

            ' Copies what picAscan currently shows into the new bitmap, over the trimmed height.
            picAscan.DrawToBitmap(_ascanBitmap, New Rectangle(0, 0, ww, hh))


        End If

        If EncoderState.ScanViewMode = 1 Then
          ' The grid margin is the waterfall width divided by the trace spacing; 550 / 10 gives
          ' 55, formatted with two decimals.
          Dim s As Single = picWattefall.Width / EncoderState.WiggleTraceSpacing
            EncoderState.Long15 = Format(s, "##,##0.00")
            _gridMargin = EncoderState.Long15
            G_Ruler.Update()
        End If

    End Sub

    Private Sub HandleFormResize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Any runtime error below, including one inside ResizeMe, is passed over and execution
        ' continues with the next statement.
        On Error Resume Next
        ' When the window size has reached the sample count, the A-scan is marked dirty and the
        ' status bar is refreshed before the layout runs.
        If _windowSize >= _sampleCount3 Then
            _ascanDirty = 1
            EncoderState.Long20 = 1
            My.Forms.MDIParent1.UpdateStatusBar()
        End If


        ResizeMe()
    End Sub

    Private Sub UpdateRangeFromLabel(sender As Object, e As EventArgs) Handles Me.Shown
        ''-------------------------------------------------------Check for zoom state

        If lblDoZoom.Text = "اجازه زوم" Then
            EncoderState.Factor17 = lblRange.Text

        Else
            EncoderState.Factor17 = RvLabel.Text
        End If


    End Sub

    Private Sub UpdateDepthFromLabel(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Non-numeric label text makes the comparison fail and jumps to ext; text equal to zero
        ' also leaves Factor15 unchanged.
        On Error GoTo ext
        If DepthLabel.Text <> 0 Then
            EncoderState.Factor15 = DepthLabel.Text
        End If
ext:

    End Sub

    Private Sub OnNoOpEvent(sender As Object, e As EventArgs)

    End Sub

    Private Sub OnUpdateRullerRequested(sender As Object, e As EventArgs)
        ' Forwards the request to CalluppdateRuller.
        CalluppdateRuller()
    End Sub

    Private Sub OnHorizontalScroll(sender As Object, e As ScrollEventArgs) Handles HS_Wigg.Scroll

    End Sub

End Class
End Namespace
