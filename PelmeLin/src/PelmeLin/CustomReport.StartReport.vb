' Loads per-trace X, Y and Z values from a binary work file and drives report generation for the
' active MainForm, passing everything through shared state in RuntimeOptions, EncoderState,
' AppSettings2 and AppSettings3 rather than through parameters. RefreshSelectedColors and
' StartReport turn list and combo selections into indexes into RuntimeOptions.Names and store them
' in EncoderState.Shorts01. StartReport then orders rows of RuntimeOptions.Matrix by their middle
' sample and checks the output folder and file. After that it calls MDIParent1.Createreport once
' for each row whose first Matrix entry is not -100. The DoEvents calls inside the long loops let
' other UI events run while this shared state is only partly built.
Option Strict Off
Option Explicit On

Imports System.IO
Imports Infragistics.Win.Misc
Imports Infragistics.Win.UltraWinTree
Imports Infragistics.Win
Imports App

Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads X, Y and Z for rows TextMarginLeft to TextMarginTop from a file of fixed-size records,
    ''' each of SampleCount + 4 four-byte Singles.
    ''' </summary>
    Private Sub LoadBinaryData()

        ' Gng is the only buffer FileGet reads into, and its Single type makes each read exactly 4
        ' bytes.
        Dim Gng As Single
        Dim nRange As Long = TextSettings.TextMarginTop - TextSettings.TextMarginLeft - 1
        Dim i As Long
        Dim J As Long
        ' Using TotalTraceCount as the upper bound gives TotalTraceCount + 1 zeroed slots, indexed
        ' directly by row i, so rows outside TextMarginLeft..TextMarginTop stay 0.
        ReDim RuntimeOptions.Xs(EncoderState.TotalTraceCount)
        ReDim RuntimeOptions.Ys(EncoderState.TotalTraceCount)
        ReDim RuntimeOptions.Zs(EncoderState.TotalTraceCount)
        ReDim AppSettings3.GridXValues(EncoderState.TotalTraceCount)
        ReDim AppSettings3.GridYValues(EncoderState.TotalTraceCount)

        Dim fn As Int32
        fn = FreeFile()
        FileOpen(fn, EncoderState.WorkFilePath, OpenMode.Binary)

        ProgressBar.Visible = True
        ProgressBar.Maximum = TextSettings.TextMarginTop + 2
        ProgressBar.Minimum = 0
        ProgressBar.Value = 0
        Dim k2 As Integer
        k2 = 0
        J = TextSettings.TextMarginTop - TextSettings.TextMarginLeft
        ' These hold TextMarginTop - TextMarginLeft + 1 slots but are filled densely through k2,
        ' so only their first k2 entries are rows actually read, and trailing slots stay 0 when
        ' rows are skipped.
        ReDim AppSettings2.Weights(J)
        ReDim AppSettings2.Prices(J)
        ReDim AppSettings2.Ratios(J)

        For i = TextSettings.TextMarginLeft To TextSettings.TextMarginTop
            ' Lets the form repaint the progress bar, and lets other handlers run while the arrays
            ' are half filled.
            System.Windows.Forms.Application.DoEvents()
            ' FileGet positions are 1-based, and X is field SampleCount of record i. With SampleCount = 10 a
            ' record is 56 bytes, so row 2 gives 2 * 56 + 1 + 40 = 153, then Y at 157 and Z at
            ' 161.
            J = i * ((EncoderState.SampleCount + 4) * 4) + 1 + EncoderState.SampleCount * 4
            ProgressBar.Value = i

            ' Rows whose fields would run past the end of the file are skipped, so k2 can fall behind
            ' i.
            If J + 3 * 4 - 1 <= LOF(fn) Then
                FileGet(fn, Gng, J)

                RuntimeOptions.Xs(i) = Gng
                AppSettings2.Weights(k2) = Gng
                AppSettings3.GridXValues(i) = Gng

                'READING YY
                J = i * ((EncoderState.SampleCount + 4) * 4) + 1 + (EncoderState.SampleCount + 1) * 4
                FileGet(fn, Gng, J)
                RuntimeOptions.Ys(i) = Gng
                AppSettings2.Prices(k2) = Gng
                AppSettings3.GridYValues(i) = Gng

                'READING ZZ
                J = i * ((EncoderState.SampleCount + 4) * 4) + 1 + (EncoderState.SampleCount + 2) * 4
                FileGet(fn, Gng, J)
                ' Z goes only to Zs and Ratios; unlike X and Y, no grid array receives it.
                RuntimeOptions.Zs(i) = Gng
                AppSettings2.Ratios(k2) = Gng

                k2 += 1
            End If
        Next

        ProgressBar.Visible = False
        FileClose(fn)

    End Sub

    Private Sub OnSettingsClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim di As DialogResult
        ' Shows the palette dialog modally, so this handler returns only after the dialog closes.
        di = My.Forms.GoogPalette_dl.ShowDialog
    End Sub

    Private Sub OnWidthChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbWidth.SelectedIndexChanged
        ' Each selection change copies the combo's visible text straight into FooterText.
        AppSettings2.FooterText = cbWidth.Text
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox2 from lstColor's selection, then fills Shorts01 with each listed name's
    ''' index in RuntimeOptions.Names, whose slots 0 to 99 are searched.
    ''' </summary>
    Private Sub RefreshSelectedColors()

        Dim L As Int16 'Counter for selected items, one loop
        Dim i As Int16
        Dim j As Int16
        Dim h As String 'Colorname

        ListBox2.Items.Clear()
        My.Forms.MDIParent1.DonTDraw()
        For L = 0 To lstColor.SelectedItems.Count - 1
            h = lstColor.SelectedItems(L).ToString
            ListBox2.Items.Add(h)
        Next

        j = lstColor.SelectedItems.Count - 1
        If j >= 0 Then
            ReDim EncoderState.Shorts01(j)
            For L = 0 To ListBox2.Items.Count - 1
                For i = 0 To 99
                    ' Objects are compared with a String under Option Strict Off, and the loop
                    ' never exits early, so a name found twice in Names takes the higher index and
                    ' a name not found leaves its slot at 0.
                    If RuntimeOptions.Names(i) = ListBox2.Items(L) Then
                        EncoderState.Shorts01(L) = i
                    End If
                Next i
            Next L
        End If

        ' With nothing selected, every lstColor item is mapped instead, so Shorts01 is empty only
        ' when lstColor itself is empty.
        If j = -1 Then 'case no item is selected
            j = lstColor.Items.Count - 1
            ReDim EncoderState.Shorts01(j)
            For L = 0 To lstColor.Items.Count - 1
                For i = 0 To 99
                    If RuntimeOptions.Names(i) = lstColor.Items(L) Then
                        EncoderState.Shorts01(L) = i
                    End If
                Next i
            Next L

        End If
        Dim dummy As Boolean
        dummy = My.Forms.MDIParent1.txtM.Focus()

    End Sub


    Public Sub StartReport()

        Dim I As Long
        Dim ii As Long
        Dim k9 As Long
        Dim icol As Long

        ' A runtime error from here on stops the report and is shown, instead of carrying on with the next
        ' statement.
        On Error GoTo ReportFailed
        ProgressBar.Value = 0
        ProgressBar.Maximum = 8

        ' All report work happens only when ActiveScanForm is a MainForm; otherwise only the focus is
        ' restored.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then

            Dim p1 As Long
            Dim Frm1 As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            My.Forms.MDIParent1.DonTDraw()
            ProgressBar.Value = 1

            ' Asking for XY before the grid data is ready only warns and unticks the box; the
            ' report still continues.
            If XYCheck.Checked = True Then
                If AppSettings3.IsReady = False Then
                    StatusMessages.StatusText = StringTable.DecodeString(14243)
                    StatusMessages.Show2()
                    StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                    MsgBox(StatusMessages.SelectedFolderDescription)
                    XYCheck.Checked = False
                End If
            End If

            ReDim RuntimeOptions.Ramp(EncoderState.TotalTraceCount)
            ReDim RuntimeOptions.Curve(EncoderState.TotalTraceCount)
            ProgressBar.Value = 2

            p1 = ReportLevelComboBox.Items.Count - 1 'Get indice
            ReDim EncoderState.Shorts01(p1)
            ' icol has not been assigned yet, so it is 0 here and the match goes to Shorts01(0),
            ' which is later copied into Short77.
            For I = 0 To 99
                If RuntimeOptions.Names(I) = ReportLevelComboBox.Text Then
                    EncoderState.Shorts01(icol) = I
                    EncoderState.Short76 = I
                    Exit For
                End If
            Next

            '************************************************************
            '*********** FILE NEED TO BE RENAME OR DELETE ***************
            '************************************************************

            Dim s1, Tp1 As String
            s1 = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            Tp1 = ""
            Tp1 = TargetDirectory.Text
            ' The sub exits whether or not a folder is picked, so a newly chosen folder is used
            ' only on the next call.
            If My.Computer.FileSystem.DirectoryExists(Tp1) = False Then
                ProgressBar.Value = 3
                StatusMessages.StatusText = StringTable.DecodeString(11862)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
                FolderBrowserDialog2.Description = StatusMessages.Value2
                If FolderBrowserDialog2.ShowDialog() = DialogResult.OK Then
                    TargetDirectory.Text = FolderBrowserDialog2.SelectedPath
                    EncoderState.LayerFolder = TargetDirectory.Text & StringTable.DecodeString(11907)
                End If
                Exit Sub
            End If

            Dim R1 As String
            R1 = txtReportName.Text
            EncoderState.Short77 = EncoderState.Shorts01(0)

            ' ReportFormat chooses the report file ending. Any other value leaves Header as it was
            ' before.
            If EncoderState.ReportFormat = 0 Then
                RuntimeOptions.Header = Tp1 & StringTable.DecodeString(11907) & R1 & StringTable.DecodeString(15173)
                ProgressBar.Value = 5
            End If

            If EncoderState.ReportFormat = 1 Then
                RuntimeOptions.Header = Tp1 & StringTable.DecodeString(11907) & R1 & StringTable.DecodeString(15182)
                ProgressBar.Value = 5
            End If

            ' OK deletes the existing file before generation, while Cancel ends the call with
            ' nothing on disk changed.
            If System.IO.File.Exists(RuntimeOptions.Header) Then
                StatusMessages.StatusText = StringTable.DecodeString(15369)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2

                StatusMessages.StatusText = StringTable.DecodeString(15384)
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                If MsgBox(StatusMessages.PreviousMessage & StringTable.DecodeString(15399) & StatusMessages.LastMessage, MsgBoxStyle.OkCancel, StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                    Kill(RuntimeOptions.Header)
                Else    'we are canceling
                    ProgressBar.Visible = False
                    Exit Sub
                End If
            End If
            ProgressBar.Value = 6

            Dim nCol As Int16 = lstColor.Items.Count - 1
            ' Fix runs before the division, and the Double result is rounded when it is stored in
            ' the Long. With TextMarginLeft = 10 and TextMarginTop = 25 this gives 15 / 2 + 10 =
            ' 17.5, which banker's rounding turns into 18.
            p1 = Fix(TextSettings.TextMarginTop - TextSettings.TextMarginLeft) / 2 + TextSettings.TextMarginLeft

            Dim sind(nCol) As Int32
            ReDim RuntimeOptions.Pans(nCol)
            Dim p3 As Int16
            Dim z As Integer

            ' Each column samples the row named by Gains(icol) at the middle position p1, and the
            ' ascending sort that follows lets Pans list row indexes in that order.
            For icol = 0 To nCol
                I = RuntimeOptions.Gains(icol)
                sind(icol) = RuntimeOptions.Matrix(I, p1)
            Next
            Array.Sort(sind)
            For icol = 0 To nCol
                I = sind(icol)
                ' Rows 0 to nCol are scanned directly here, and on equal values the last match
                ' wins. When Gains maps each column to its own row, middle values 30, 10, 20 for
                ' rows 0, 1, 2 sort to 10, 20, 30 and give Pans = 1, 2, 0.
                For ii = 0 To nCol
                    k9 = RuntimeOptions.Matrix(ii, p1)
                    If k9 = I Then
                        RuntimeOptions.Pans(icol) = ii
                    End If

                Next
            Next
            '************************************
            ProgressBar.Value = 7
            p3 = lstColor.Items.Count - 1
            ProgressBar.Visible = False

            '************************************
            '********  Main loop creating graph*****
            '************************************
            RuntimeOptions.Scale = EncoderState.TimeRangeNs * 0.3 / (2 * Val(TextBox4.Text) ^ 0.5)
            RuntimeOptions.Gain = -1
            RuntimeOptions.Channel = RuntimeOptions.Pans(0)


            If Tp1 = "" Then Tp1 = EncoderState.LayerFolder
            ReDim RuntimeOptions.Volumes(EncoderState.TotalTraceCount)
            ProgressBar.Visible = True

            ProgressBar.Maximum = RuntimeOptions.Offset + 2
            ProgressBar.Minimum = 0
            ProgressBar.Value = 0

            ' Finds where the chosen Names index (Short77) sits in Pans and sets Gain to the row
            ' just before it. Gain becomes -1 when that index is first in Pans or missing from it.
            For I = 0 To nCol
                k9 = RuntimeOptions.Pans(I)
                If k9 = EncoderState.Short77 Then

                    z = I - 1
                    If z >= 0 Then
                        RuntimeOptions.Gain = RuntimeOptions.Pans(z)
                    Else
                        RuntimeOptions.Gain = -1
                    End If

                End If
            Next

            For icol = 0 To 99


                ' Rows whose first Matrix entry is -100 are skipped, and each other row from 0 to
                ' 99 gets its own Createreport call with Short77 set to that row.
                If RuntimeOptions.Matrix(icol, 0) <> -100 Then

                    System.Windows.Forms.Application.DoEvents()
                    ProgressBar.Value = ProgressBar.Value + 1
                    EncoderState.Short77 = icol
                    My.Forms.MDIParent1.Createreport()

                    ' Only indexes 0 to TotalTraceCount - 1 are copied.
                    For I = 0 To EncoderState.TotalTraceCount - 1
                        ' Ramp and Curve take whatever Rates and Volumes hold once this row's
                        ' Createreport call has returned.
                        RuntimeOptions.Ramp(I) = RuntimeOptions.Rates(I)
                        RuntimeOptions.Curve(I) = RuntimeOptions.Volumes(I)
                    Next I

                    My.Forms.MDIParent1.CallNodes()

                    My.Forms.MDIParent1.treeFiles.Refresh()
                    ' Gain goes up by one for each generated row, counting on from the value
                    ' chosen before the loop.
                    RuntimeOptions.Gain += 1
                End If
            Next
            ProgressBar.Visible = False

        End If

        ' Also reached when ActiveScanForm is not a MainForm, and Exit Sub keeps the normal path
        ' out of the error handler.
        My.Forms.MDIParent1.txtM.Focus()
        Exit Sub
' Any runtime error after On Error ends up here, hiding the progress bar and showing the message.
' Shared state changed before the error keeps its new values.
ReportFailed:
        ProgressBar.Visible = False
        MsgBox(Err.Description, MsgBoxStyle.Critical)
    End Sub


End Class
End Namespace
