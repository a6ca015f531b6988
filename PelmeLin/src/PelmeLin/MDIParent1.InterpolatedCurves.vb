' Adds curve rebuilding and several menu and control handlers to the MDI parent form, all working
' through shared App-level state. The curve routine resizes four shared arrays together, then
' processes Weights and Prices in turn. For each array it keeps only the points where the value
' changes, smooths them with a four-point running mean, and rewrites the array from index 0 by
' straight-line interpolation between those points. Most handlers act only when the active MDI
' child is a MainForm. The speed handler runs only while _isFftEnabled is False, and a mouse-down
' on the speed box clears that flag.
Imports Infragistics.Win.UltraWinExplorerBar

Namespace PelmeLin
    Partial Public Class MDIParent1
        Inherits System.Windows.Forms.Form

        Private Sub BuildInterpolatedCurves()
            ' Any runtime error in this routine, such as an index past an array bound, is skipped
            ' and execution continues at the next statement, so the arrays can be left partly
            ' rewritten.
            On Error Resume Next
            Dim StreamRead1 As Integer = FreeFile()
            FileOpen(StreamRead1, App.Globals.WorkFilePath, OpenMode.Binary)
            ' ReDim without Preserve clears the contents. All four arrays get TotalTraceCount + 1 zeroed
            ' entries, so they share one upper bound.
            ReDim App.AppSettings2.Weights(App.Globals.TotalTraceCount)
            ReDim App.AppSettings2.Prices(App.Globals.TotalTraceCount)
            ReDim App.AppSettings2.Thresholds(App.Globals.TotalTraceCount)
            ReDim App.AppSettings2.Ratios(App.Globals.TotalTraceCount)
            Dim j, Cpt2 As Long
            Dim Cmp2 As Double
            Dim EndValue2 As Double = 0
            Dim EndValue3 As Double = 0
            Dim NbrPixels As Short = CShort(App.Globals.SampleCount + 4)
            Dim Data(NbrPixels) As Single
            Dim CmptV1 As Long = 0
            Dim CmptV2 As Long = 0
            Dim regie2() As Long = Nothing
            Dim Somme, Temp2 As Double
            Dim MedianSize As Integer = 4
            Cpt2 = 0
            ' Slot 0 of regie2 is seeded with 1, so the change indices found below start at slot
            ' 1.
            ReDim Preserve regie2(Cpt2)
            regie2(Cpt2) = 1
            Cpt2 = Cpt2 + 1
            ' Cmp2 holds the most recent kept value; starting it at Weights(0) guarantees index 0
            ' is zeroed by the first test.
            Cmp2 = App.AppSettings2.Weights(0)
            Dim ZZZ As Integer
            Dim CmptV As Long
            Dim DX(), Y() As Double
            Dim Fin As Long
            Dim LastValue As Double = 0
            Dim DVangle2 As Double
            Dim DTime2 As Integer
            Dim nx1 As Double
            Dim Cpt1 As Long
            Dim tmp1 As Double

            ' Zeroes every entry that repeats the last kept value and records each index where the
            ' value changes. Example: [5,5,7,7,7,3] with Cmp2=5 becomes [0,0,7,0,0,3], and regie2
            ' becomes [1,2,5].
            For j = 0 To UBound(App.AppSettings2.Weights)
                If App.AppSettings2.Weights(j) = Cmp2 Then
                    Cmp2 = App.AppSettings2.Weights(j)
                    App.AppSettings2.Weights(j) = 0
                End If

                If App.AppSettings2.Weights(j) <> 0 Then
                    Cmp2 = App.AppSettings2.Weights(j)
                    ReDim Preserve regie2(Cpt2)
                    regie2(Cpt2) = j
                    Cpt2 = Cpt2 + 1
                End If
            Next

            Cpt2 = 0
            ReDim DX(0)
            ReDim Y(0)
            Fin = 0
            ' Surviving nonzero entries become knots: DX holds their indices and Y their values,
            ' Fin the first index and CmptV the last. A genuine value of 0 cannot become a knot.
            For j = 0 To UBound(App.AppSettings2.Weights)
                If App.AppSettings2.Weights(j) <> 0 Then
                    ReDim Preserve DX(Cpt2)
                    DX(Cpt2) = j
                    CmptV = j
                    If (Fin = 0) Then
                        Fin = j
                    End If
                    ReDim Preserve Y(Cpt2)
                    Y(Cpt2) = App.AppSettings2.Weights(j)
                    Cpt2 = Cpt2 + 1
                End If
            Next

            ' In-place running mean over four knots; each Y(j) reads Y(j+1..j+3) before they are
            ' overwritten, so it averages original values. Example: Y=[2,4,6,8,10] becomes
            ' [5,7,6,8,10]. The last three knots keep their values, and with fewer than four knots
            ' nothing changes.
            For j = 0 To Cpt2 - MedianSize
                Somme = 0
                For ZZZ = 0 To (MedianSize - 1)
                    Somme = Somme + Y(ZZZ + j)
                Next
                Temp2 = Somme / MedianSize
                Y(j) = Temp2
            Next

            Cpt1 = 0
            ' Fills DX(j+1)-DX(j) slots per knot pair at slope dY/dX, writing from index 0 rather
            ' than from DX(0). Example: DX=[2,5], Y=[7,3] writes 7, 5.667 and 4.333 to
            ' Weights(0..2). The final knot's own value is not written, and slots past Cpt1 keep
            ' their earlier content.
            For j = 0 To UBound(DX) - 1
                DVangle2 = Y(j + 1) - Y(j)
                DTime2 = CInt(DX(j + 1) - DX(j))
                'valeur estimee de deltaX
                nx1 = DVangle2 / DTime2
                Cpt2 = 0
                For ZZZ = 0 To DTime2 - 1
                    tmp1 = Y(j) + nx1 * ZZZ
                    ' Each value is rounded by formatting it with the decoded pattern, then parsed
                    ' back with CDbl under the current culture.
                    App.AppSettings2.Weights(Cpt1) = CDbl(Format(tmp1, App.StringTable.DecodeString(55478)))
                    LastValue = App.AppSettings2.Weights(Cpt1)
                    Cpt1 = Cpt1 + 1
                Next
            Next

            ' When CmptV1 lies past the last written slot, writing restarts on that slot and ramps
            ' from LastValue toward EndValue2 over CmptV1-(Cpt1-1) steps.
            If CmptV1 > Cpt1 - 1 Then
                DVangle2 = EndValue2 - App.AppSettings2.Weights(Cpt1 - 1)
                DTime2 = CInt(CmptV1 - (Cpt1 - 1))
                nx1 = DVangle2 / DTime2
                Cpt2 = 0
                Cpt1 = Cpt1 - 1
                For ZZZ = 0 To DTime2 - 1
                    tmp1 = LastValue + nx1 * ZZZ
                    App.AppSettings2.Weights(Cpt1) = CDbl(Format(tmp1, App.StringTable.DecodeString(55478)))
                    Cpt1 = Cpt1 + 1
                Next
            End If

            '****************************************************************************
            Cpt2 = 0
            ' ReDim without Preserve discards the indices collected during the Weights pass.
            ReDim regie2(0)
            regie2(0) = 1
            Cpt2 = Cpt2 + 1
            ' Unlike the Weights pass, Cmp2 is seeded from index 1, so Prices(0) survives when it
            ' differs from Prices(1). With only one entry, the read fails silently and Cmp2 keeps
            ' its last value from the Weights pass.
            Cmp2 = App.AppSettings2.Prices(1)
            For j = 0 To UBound(App.AppSettings2.Weights)
                If App.AppSettings2.Prices(j) = Cmp2 Then
                    Cmp2 = App.AppSettings2.Prices(j)
                    App.AppSettings2.Prices(j) = 0
                End If

                If App.AppSettings2.Prices(j) <> 0 Then
                    Cmp2 = App.AppSettings2.Prices(j)
                    ReDim Preserve regie2(Cpt2)
                    regie2(Cpt2) = j
                    Cpt2 = Cpt2 + 1
                End If
            Next

            Cpt2 = 0
            ReDim DX(0)
            ReDim Y(0)
            Fin = 0
            ' The bound comes from Weights, which matches Prices only because both were
            ' redimensioned together above.
            For j = 0 To UBound(App.AppSettings2.Weights)
                If App.AppSettings2.Prices(j) <> 0 Then
                    ReDim Preserve DX(Cpt2)
                    DX(Cpt2) = j
                    CmptV = j
                    If (Fin = 0) Then
                        Fin = j
                    End If
                    ReDim Preserve Y(Cpt2)
                    Y(Cpt2) = App.AppSettings2.Prices(j)
                    Cpt2 = Cpt2 + 1
                End If
            Next

            For j = 0 To Cpt2 - MedianSize
                Somme = 0
                For ZZZ = 0 To (MedianSize - 1)
                    Somme = Somme + Y(ZZZ + j)
                Next
                Temp2 = Somme / MedianSize
                Y(j) = Temp2
            Next

            ' Same interpolation as the Weights pass, restarting the Prices output at index 0.
            Cpt1 = 0
            For j = 0 To UBound(DX) - 1
                DVangle2 = Y(j + 1) - Y(j)
                DTime2 = CInt(DX(j + 1) - DX(j))
                'valeur estimee de deltaX
                nx1 = DVangle2 / DTime2
                Cpt2 = 0
                For ZZZ = 0 To DTime2 - 1
                    tmp1 = Y(j) + nx1 * ZZZ
                    App.AppSettings2.Prices(Cpt1) = CDbl(Format(tmp1, App.StringTable.DecodeString(55478)))
                    LastValue = App.AppSettings2.Prices(Cpt1)
                    Cpt1 = Cpt1 + 1
                Next
            Next

            ' Mirrors the Weights tail step, with CmptV2 and EndValue3 in place of CmptV1 and
            ' EndValue2.
            If CmptV2 > Cpt1 - 1 Then
                DVangle2 = EndValue3 - App.AppSettings2.Prices(Cpt1 - 1)
                DTime2 = CInt(CmptV2 - (Cpt1 - 1))
                nx1 = DVangle2 / DTime2
                Cpt2 = 0
                Cpt1 = Cpt1 - 1
                For ZZZ = 0 To DTime2 - 1
                    tmp1 = LastValue + nx1 * ZZZ
                    App.AppSettings2.Prices(Cpt1) = CDbl(Format(tmp1, App.StringTable.DecodeString(55478)))
                    Cpt1 = Cpt1 + 1
                Next
            End If
        End Sub

        Private Sub HandleExplorerItemClick(ByVal sender As Object, ByVal e As ItemEventArgs) Handles TreeView.ItemClick

        End Sub

        ''' <summary>
        ''' Deletes the file named by DisplayLabelY when DisplayLabelX matches one of six known
        ''' folder names; the path is DisplayAuthor, the folder and the file name joined by a
        ''' decoded separator.
        ''' </summary>
        Private Sub CleanupOutputFiles(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteDataFileToolStripMenuItem.Click
            App.StatusMessages.StatusText = App.StringTable.DecodeString(55633)
            App.StatusMessages.Show2()
            ' The description captured here is prefixed to every confirmation prompt below.
            App.StatusMessages.SelectedFolderDescription = App.StatusMessages.Value2
            Dim fLocal As String
            Dim SMTF As String
            ' The six checks are independent, so if two folder names were equal, the user would be
            ' prompted and the file deleted once per match.
            If App.TextSettings.DisplayLabelX = App.StatusMessages.DataFolder Then
                fLocal = App.TextSettings.DisplayLabelY
                SMTF = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.DataFolder & App.StringTable.DecodeString(11907) & fLocal
                ' Only this first prompt appends an extra decoded string; Kill runs only on OK,
                ' and no error handler surrounds it.
                If MsgBox(App.StatusMessages.SelectedFolderDescription & App.StringTable.DecodeString(3773) & fLocal & App.StringTable.DecodeString(55648), MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(SMTF)
                End If
            End If
            If App.TextSettings.DisplayLabelX = App.StatusMessages.ProcessedFolder Then
                fLocal = App.TextSettings.DisplayLabelY
                SMTF = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.ProcessedFolder & App.StringTable.DecodeString(11907) & fLocal
                If MsgBox(App.StatusMessages.SelectedFolderDescription & App.StringTable.DecodeString(3773) & fLocal, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(SMTF)
                End If
            End If
            If App.TextSettings.DisplayLabelX = App.StatusMessages.ResultsFolder Then
                fLocal = App.TextSettings.DisplayLabelY
                SMTF = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.ResultsFolder & App.StringTable.DecodeString(11907) & fLocal
                If MsgBox(App.StatusMessages.SelectedFolderDescription & App.StringTable.DecodeString(3773) & fLocal, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(SMTF)
                End If
            End If
            If App.TextSettings.DisplayLabelX = App.StatusMessages.SubFolder Then
                fLocal = App.TextSettings.DisplayLabelY
                SMTF = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.SubFolder & App.StringTable.DecodeString(11907) & fLocal
                If MsgBox(App.StatusMessages.SelectedFolderDescription & App.StringTable.DecodeString(3773) & fLocal, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(SMTF)
                End If
            End If
            If App.TextSettings.DisplayLabelX = App.StatusMessages.ImagesFolder Then
                fLocal = App.TextSettings.DisplayLabelY
                SMTF = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.ImagesFolder & App.StringTable.DecodeString(11907) & fLocal
                If MsgBox(App.StatusMessages.SelectedFolderDescription & App.StringTable.DecodeString(3773) & fLocal, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(SMTF)
                End If
            End If
            If App.TextSettings.DisplayLabelX = App.StatusMessages.ExportFolder Then
                fLocal = App.TextSettings.DisplayLabelY
                SMTF = App.TextSettings.DisplayAuthor & App.StringTable.DecodeString(11907) & App.StatusMessages.ExportFolder & App.StringTable.DecodeString(11907) & fLocal
                If MsgBox(App.StatusMessages.SelectedFolderDescription & App.StringTable.DecodeString(3773) & fLocal, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Kill(SMTF)
                End If
            End If

            ' The file tree is rebuilt and redrawn after any deletion so that it no longer shows
            ' the removed entry.
            CallNodes()
            treeFiles.Refresh()
            txtM.Focus()
        End Sub

        Private Sub txtSpeed_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpeed.LostFocus

        End Sub

        Private Sub OnSpeedMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles txtSpeed.MouseDown
            ' Clearing the flag lets SyncSpeedTrackBar react to the edits that follow this click.
            _isFftEnabled = False
        End Sub

        Private Sub SyncSpeedTrackBar(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSpeed.ValueChanged
            If Not _isFftEnabled Then
                ' Any error, such as CDbl failing on non-numeric text, jumps to L0 and skips the
                ' rest of the update.
                On Error GoTo L0
                App.Globals.ActiveScanForm = Me.ActiveMdiChild
                If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                    Dim c As MainForm
                    Dim s As String
                    Dim x As String
                    c = CType(App.Globals.ActiveScanForm, MainForm)
                    c.lblTempF.Text = Label1.Text
                    ' The path label of the active MainForm is copied from Label1 and also becomes
                    ' the global work file path.
                    App.Globals.WorkFilePath = c.lblTempF.Text
                    App.HyperbolaState.CurrentMode = 2
                    SpeedTrackBar.MinValue = 1
                    SpeedTrackBar.MaxValue = 3000
                    Dim s1 As Single
                    ' Without decimal commas, the track bar moves only when the text contains the
                    ' decoded separator string. The value is scaled by 10000 and capped at 3000,
                    ' so "0.015" gives 150.
                    If App.Globals.UsesDecimalComma = False Then
                        s = txtSpeed.Text
                        If s.Contains(App.StringTable.DecodeString(4852)) Then
                            x = s.Replace(App.StringTable.DecodeString(4852), App.StringTable.DecodeString(6080))
                            s1 = CDbl(txtSpeed.Text) * 10000
                            If s1 > SpeedTrackBar.MaxValue Then s1 = SpeedTrackBar.MaxValue
                            SpeedTrackBar.Value = s1
                        End If
                    End If
                    ' With decimal commas, the track bar always follows the text, using the same
                    ' scale and cap.
                    If App.Globals.UsesDecimalComma = True Then
                        s1 = CDbl(txtSpeed.Text) * 10000
                        If s1 > SpeedTrackBar.MaxValue Then s1 = SpeedTrackBar.MaxValue
                        SpeedTrackBar.Value = s1
                    End If
                    ' The decoded separator is swapped before Val parses x; Val ignores the
                    ' current culture and returns 0 for text that does not start with a number.
                    s = txtSpeed.Text
                    If s.Contains(App.StringTable.DecodeString(6080)) Then
                        x = s.Replace(App.StringTable.DecodeString(6080), App.StringTable.DecodeString(4852))
                    Else
                        x = txtSpeed.Text
                    End If
                    _speedValue = Val(x)
                    ' Speeds above 0.29 are clamped, and the box text is replaced with a decoded
                    ' string.
                    If _speedValue > 0.29 Then
                        txtSpeed.Text = App.StringTable.DecodeString(54496)
                        _speedValue = 0.29F
                    End If
                    Dim rdp As Double
                    ' rdp is the square of Wavelength×1e-9 divided by the speed. Example:
                    ' wavelength 500 and speed 0.25 give (2e-6)^2 = 4e-12. A speed of 0 yields a
                    ' Double infinity rather than an exception.
                    rdp = (App.HyperbolaState.Wavelength * 0.000000001 / _speedValue) ^ 2
                    RdpLabel.Text = Format(rdp, App.StringTable.DecodeString(20970))
                    ' Lets the updated labels repaint before the handler returns.
                    Application.DoEvents()
                End If
            End If
L0:
        End Sub

        ''' <summary>
        ''' Does nothing unless a MainForm is active and the color dialog returns OK.
        ''' </summary>
        Private Sub PickLineColor(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLineColor.Click
            App.Globals.ActiveScanForm = Me.ActiveMdiChild
            If TypeOf App.Globals.ActiveScanForm Is MainForm Then
                Dim c As MainForm
                c = CType(App.Globals.ActiveScanForm, MainForm)
                DonTDraw()
                If ColorSelector.ShowDialog() = DialogResult.OK Then
                    App.HyperbolaState.LineRed = ColorSelector.Color.R
                    App.HyperbolaState.LineGreen = ColorSelector.Color.G
                    App.HyperbolaState.LineBlue = ColorSelector.Color.B
                    ' FromArgb with three components gives an opaque color built from the stored
                    ' channels.
                    App.HyperbolaState.LineColor = Color.FromArgb(App.HyperbolaState.LineRed, App.HyperbolaState.LineGreen, App.HyperbolaState.LineBlue)
                    btnLineColor.BackColor = App.HyperbolaState.LineColor
                    ' The button shows the new color, and invalidating the form's picture box
                    ' makes it repaint.
                    c.picWattefall.Invalidate()
                    txtM.Focus()
                End If
            End If
        End Sub

        Private Sub ShowAboutDialog(ByVal sender As Object, ByVal e As System.EventArgs) Handles Create3DProjectToolStripMenuItem.Click
            Dim c As DialogResult
            ' Shows the My.Forms default instance of For3DDir modally; the handler continues only
            ' after that form closes.
            c = My.Forms.For3DDir.ShowDialog()
        End Sub
    End Class
End Namespace
