' Builds a Google Earth style report. StartReportGoogle checks the target folder and lets the user
' confirm deleting an existing output file. When the active scan form is a MainForm, it orders the
' layers by their Matrix value at the middle trace and reads X, Y and Z for each trace in the
' selected range from the binary work file. It then runs CreatereportNoText once for each Matrix
' row that is in use, and finally hands over to the MainForm's Google Earth method. The other
' handlers show unit messages, build a palette strip bitmap, copy the lstColor selection into
' ListBox2, LengthCombo and Shorts01, and save the dialog's options to EncoderState.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports App


Namespace PelmeLin
Partial Public Class CustomReport
    Inherits System.Windows.Forms.Form

#Region "Create Probe GoogleEarth"
    ''' <summary>
    ''' The two early exits re-enable Button5 and hide ProgressBar. The normal path does not touch
    ''' Button5.
    ''' </summary>
    Public Sub StartReportGoogle()

        Dim i, ii, jj, j, i1, iTempLayer As Long
        Dim sd As Single
        Dim iCountLayerLines, iCountLayerLinesGoogle As Short
        Dim str As String
        Dim LayerTempNom() As Integer
        Dim fl As Integer
        Dim nRow As Integer
        Dim pp, piCountLayerLinesGoogle As Long
        Dim nname As String

        nname = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        str = ""
        str = TargetDirectory.Text
        ' A missing folder lets the user pick one, which updates TargetDirectory and LayerFolder.
        ' The method still exits, so the report must be started again.
        If My.Computer.FileSystem.DirectoryExists(str) = False Then
            StatusMessages.StatusText = StringTable.DecodeString(11862)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            FolderBrowserDialog2.Description = StatusMessages.Value2
            If FolderBrowserDialog2.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                TargetDirectory.Text = FolderBrowserDialog2.SelectedPath
                EncoderState.LayerFolder = TargetDirectory.Text & StringTable.DecodeString(11907)
            End If
            Button5.Enabled = True
            ProgressBar.Visible = False
            Exit Sub
        End If

        ' The output path is the target folder, a fixed segment, the separator and a file name. If
        ' that file already exists, OK deletes it and Cancel abandons the run.
        AppSettings2.OverrideText = str & StringTable.DecodeString(11907) & AppSettings2.Separator & StringTable.DecodeString(15402)
        If File.Exists(AppSettings2.OverrideText) Then
            StatusMessages.StatusText = StringTable.DecodeString(15369)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(15384)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            If MsgBox(StatusMessages.PreviousMessage + StringTable.DecodeString(15399) + StatusMessages.LastMessage, MsgBoxStyle.OkCancel, StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then
                Kill(AppSettings2.OverrideText)
            Else
                Button5.Enabled = True
                ProgressBar.Visible = False
                Exit Sub
            End If
        End If

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim form As MainForm = CType(EncoderState.ActiveScanForm, MainForm)


            My.Forms.MDIParent1.DonTDraw()
            ReDim RuntimeOptions.Ramp(EncoderState.TotalTraceCount)
            ReDim RuntimeOptions.Curve(EncoderState.TotalTraceCount)
            iTempLayer = LengthCombo.Items.Count - 1
            ReDim EncoderState.Shorts01(iTempLayer)
            ' jj has not been assigned yet, so it is 0 and only Shorts01(0) is set here. If no
            ' name among the first 100 matches LengthCombo's text, neither Shorts01(0) nor Short76
            ' changes.
            For i = 0 To 99
                If RuntimeOptions.Names(i) = LengthCombo.Text Then
                    EncoderState.Shorts01(jj) = CShort(i)
                    EncoderState.Short76 = CShort(i)
                    Exit For
                End If
            Next i

            iCountLayerLines = CShort(LengthCombo.Items.Count - 1)


            ' i1 is the middle trace of TextMarginLeft..TextMarginTop. For example, Left = 100 and
            ' Top = 300 give 200 / 2 + 100 = 200.
            i1 = CLng(Fix(TextSettings.TextMarginTop - TextSettings.TextMarginLeft) / 2 + TextSettings.TextMarginLeft)
            ReDim LayerTempNom(iCountLayerLines)
            ReDim RuntimeOptions.Pans(iCountLayerLines)

            ' Gains(i) picks which Matrix row supplies slot i's value at trace i1. CInt rounds
            ' that value to an Integer before sorting.
            For i = 0 To iCountLayerLines
                j = RuntimeOptions.Gains(i)
                LayerTempNom(i) = CInt(RuntimeOptions.Matrix(j, i1))
            Next
            Array.Sort(LayerTempNom)
            ' Each sorted value is mapped back to the row that holds it, so Pans lists row indices
            ' in ascending order of value. If rows 0, 1 and 2 hold 30, 10 and 20, then Pans
            ' becomes 1, 2, 0. When two rows hold equal values, the later row wins for both slots.
            For i = 0 To iCountLayerLines
                j = LayerTempNom(i)

                For jj = 0 To iCountLayerLines
                    ii = CLng(RuntimeOptions.Matrix(jj, i1))
                    If ii = j Then RuntimeOptions.Pans(i) = CShort(jj)

                Next jj
            Next i
            iCountLayerLinesGoogle = CShort(lstColor.Items.Count - 1)
            piCountLayerLinesGoogle = TextSettings.TextMarginTop - TextSettings.TextMarginLeft - 1
            ReDim RuntimeOptions.Zs(EncoderState.TotalTraceCount)
            ReDim RuntimeOptions.Xs(EncoderState.TotalTraceCount)
            ReDim RuntimeOptions.Ys(EncoderState.TotalTraceCount)
            fl = FreeFile()
            FileOpen(fl, EncoderState.WorkFilePath, OpenMode.Binary)
            ProgressBar.Visible = True
            ' ProgressBar.Value is set to q1, which never exceeds TextMarginTop, so it stays below
            ' this maximum as long as Left is not negative.
            ProgressBar.Maximum = CInt(TextSettings.TextMarginTop + 2)
            ProgressBar.Minimum = 0
            ProgressBar.Value = 0
            nRow = 0
            ' pp is used first as an upper bound, giving one slot per trace in the range. nRow
            ' fills these slots separately from q1 and advances only for traces that lie fully
            ' inside the file, so trailing slots stay 0 when the file is short.
            pp = TextSettings.TextMarginTop - TextSettings.TextMarginLeft
            ReDim AppSettings2.Weights(pp)
            ReDim AppSettings2.Prices(pp)
            ReDim AppSettings2.Ratios(pp)

            For q1 = TextSettings.TextMarginLeft To TextSettings.TextMarginTop

                ' DoEvents lets the form repaint the progress bar during a long read.
                Application.DoEvents()
                ' Each trace record holds SampleCount four-byte values plus four more, so a record is
                ' (SampleCount + 4) * 4 bytes. X sits right after the SampleCount values, and Y and Z follow
                ' it. The + 1 is needed because FileGet positions are 1-based. For example, with
                ' SampleCount = 512 and q1 = 3 this gives 3 * 2064 + 1 + 2048 = 8241.
                pp = q1 * ((EncoderState.SampleCount + 4) * 4) + 1 + EncoderState.SampleCount * 4

                ProgressBar.Value = CInt(q1)

                ' X, Y and Z are consecutive four-byte Singles starting at pp, so the last byte of
                ' Z is at pp + 11. This check skips any trace whose three values would run past
                ' the end of the file.
                If (pp + 11) <= LOF(fl) Then
                    ' FileGet into a Single reads four bytes at the 1-based position pp.
                    FileGet(fl, sd, pp)
                    RuntimeOptions.Xs(q1) = sd
                    AppSettings2.Weights(nRow) = sd
                    ' Y's position is X's position plus 4, and Z's is X's position plus 8.
                    pp = q1 * ((EncoderState.SampleCount + 4) * 4) + 1 + (EncoderState.SampleCount + 1) * 4
                    FileGet(fl, sd, pp)
                    RuntimeOptions.Ys(q1) = sd
                    AppSettings2.Prices(nRow) = sd
                    pp = q1 * ((EncoderState.SampleCount + 4) * 4) + 1 + (EncoderState.SampleCount + 2) * 4
                    FileGet(fl, sd, pp)
                    RuntimeOptions.Zs(q1) = sd
                    AppSettings2.Ratios(nRow) = sd
                    nRow = nRow + 1
                End If
            Next
            ProgressBar.Visible = False
            FileClose(fl)
            ' Val reads only a leading number, so a blank or non-numeric TextBox4 counts as 0. For
            ' example, TimeRangeNs = 10 and TextBox4 = 9 give 3 / 6 = 0.5.
            RuntimeOptions.Scale = CSng((EncoderState.TimeRangeNs * 0.3) / (2 * (Val(TextBox4.Text) ^ 0.5)))
            ' Gain is -1 while the first row is processed and rises by one after each row, so it
            ' is always one less than the number of rows already done.
            RuntimeOptions.Gain = -1
            ' The starting channel is the row with the smallest value at trace i1.
            RuntimeOptions.Channel = RuntimeOptions.Pans(0)
            If str = "" Then
                str = EncoderState.LayerFolder
            End If
            ReDim RuntimeOptions.Volumes(EncoderState.TotalTraceCount)
            ProgressBar.Visible = True
            ' ProgressBar.Value rises by one for each processed Matrix row, not for each trace.
            ProgressBar.Maximum = RuntimeOptions.Offset + 2
            ProgressBar.Minimum = 0
            ProgressBar.Value = 0

            For k1 = 0 To 99 Step 1
                ' Rows whose first value is -100 are skipped. Each other row's index is stored in
                ' Short77 just before CreatereportNoText is called.
                If RuntimeOptions.Matrix(k1, 0) = -100 Then Continue For
                Application.DoEvents()
                ProgressBar.Value = ProgressBar.Value + 1
                EncoderState.Short77 = CShort(k1)
                My.Forms.MDIParent1.CreatereportNoText()
                ' Only indices 0 to TotalTraceCount - 1 are copied, so the last element of Ramp and Curve is
                ' left as is.
                For n = 0 To EncoderState.TotalTraceCount - 1 Step 1
                    RuntimeOptions.Ramp(n) = RuntimeOptions.Rates(n)
                    RuntimeOptions.Curve(n) = RuntimeOptions.Volumes(n)

                Next
                ' The tree is refreshed after each row, so the UI updates while the loop runs.
                My.Forms.MDIParent1.CallNodes()
                My.Forms.MDIParent1.treeFiles.Refresh()
                RuntimeOptions.Gain += 1S

            Next
            ProgressBar.Visible = False
            If EncoderState.Flag49 = True Then
                If EncoderState.Flag49 = True Then
                    ' IsReady and SelectedIndex are set before the export call, and rbGLine
                    ' chooses which of the form's two Google Earth methods runs.
                    AppSettings2.IsReady = True
                    AppSettings2.SelectedIndex = 1
                    If rbGLine.Checked Then form.GoogleEarthRepLines() Else form.GoogleEarthRep()
                End If
            End If
        End If
        ' Focus moves to txtM even when the active form is not a MainForm.
        My.Forms.MDIParent1.txtM.Focus()
    End Sub

#End Region

#Region "Control Form"
    Private Sub ColorSelectionChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' The unit code is parsed from the MainForm's lblUn_dp label, and CShort throws if that text
    ''' is not numeric. Codes 0 and 1 select one message, and codes 2 and 3 select another. Any
    ''' other code leaves SelectedFolderDescription unchanged.
    ''' </summary>
    Private Sub ColorFirstChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim form As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            EncoderState.LengthUnitCode = CShort(form.lblUn_dp.Text)
            If EncoderState.LengthUnitCode = 0 Or EncoderState.LengthUnitCode = 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(15411)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            End If
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                StatusMessages.StatusText = StringTable.DecodeString(15426)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            End If
        End If
        My.Forms.MDIParent1.txtM.Focus()
    End Sub


    ''' <summary>
    ''' Does the same as ColorFirstChanged: it reads the unit code and picks the message for code 0
    ''' or 1 versus code 2 or 3.
    ''' </summary>
    Private Sub ColorSecondChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim form As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            EncoderState.LengthUnitCode = CShort(form.lblUn_dp.Text)
            If EncoderState.LengthUnitCode = 0 Or EncoderState.LengthUnitCode = 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(15411)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            End If
            If EncoderState.LengthUnitCode = 2 Or EncoderState.LengthUnitCode = 3 Then
                StatusMessages.StatusText = StringTable.DecodeString(15426)
                StatusMessages.Show2()
                StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            End If
        End If
        My.Forms.MDIParent1.txtM.Focus()
    End Sub


#End Region

#Region "Pallete"
    ''' <summary>
    ''' Fills _byteBuffer4 with _height rows in which each byte equals its column index, so every
    ''' row reads 0, 1, 2 and so on. Both bitmaps are built over the same unmanaged block. GDI+ does
    ''' not copy a scan0 buffer, so that block must stay allocated while either bitmap is in use.
    ''' </summary>
    Private Sub BuildPixelBitmap()
        Dim nLoop As Long
        Dim kIndex As Byte
        Dim sizee As Long
        ' ReDim with upper bound sizee gives sizee + 1 bytes. With _binCount = 256 and _height =
        ' 50 that is 12801 bytes, which covers the 50 rows of stride 256 that the constructors
        ' read.
        sizee = CLng(_binCount * _height)
        ReDim _byteBuffer4(sizee)
        nLoop = 0

        Dim rgb As Long, ptrBM As IntPtr
        Dim y, x As Long


        ' All rows are identical, so filling them bottom-up gives the same bytes as filling them
        ' top-down.
        For y = _height - 1 To 0 Step -1
            rgb = 0

            For x = 0 To _binCount - 1
                kIndex = CType(rgb, Byte)
                _byteBuffer4(nLoop) = kIndex
                rgb = rgb + 1
                nLoop = nLoop + 1
            Next x
        Next y


        ptrBM = AllocHGlobal(SizeOf(GetType(Byte)) * _byteBuffer4.Length)
        Copy(_byteBuffer4, 0, ptrBM, _byteBuffer4.Length)
        _bitmap = New Bitmap(256, 50, 256, _pixelFormat, ptrBM)
        PaletteAssets.BaseBitmap = New Bitmap(256, 50, 256, _pixelFormat, ptrBM)
    End Sub


#End Region


#Region "Options"


#End Region
#Region "Nomechanie layerov"

    Private Sub lstColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstColor.Click
        ' Any error jumps to er and is swallowed. When nothing is selected (index -1), LengthCombo
        ' keeps its text, but txtGoogDesc still copies it.
        On Error GoTo er
        Dim ii As Short
        ii = CShort(lstColor.SelectedIndex)
        If ii >= 0 Then LengthCombo.Text = RuntimeOptions.Names(ii)
        txtGoogDesc.Text = LengthCombo.Text
er:
    End Sub

    Private Sub lstColor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstColor.SelectedIndexChanged
    End Sub

    Private Sub Placeholder2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub Placeholder3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Rebuilds ListBox2 and LengthCombo from lstColor's current selection and records each item's
    ''' index into Names in Shorts01. The lookup checks only the first 100 names.
    ''' </summary>
    Private Sub UpdateSelectedColors()
        Dim ii, i, iCountLayerLinesGoogle As Short
        Dim kk As Integer
        Dim strTempLayer As String
        ListBox2.Items.Clear()
        My.Forms.MDIParent1.DonTDraw()
        LengthCombo.Items.Clear()
        For i = 0 To lstColor.SelectedItems.Count - 1
            strTempLayer = lstColor.SelectedItems(CInt(i)).ToString
            kk = ListBox2.Items.Add(strTempLayer)
        Next
        iCountLayerLinesGoogle = CShort(lstColor.SelectedItems.Count - 1)
        ' With no selection the upper bound is -1, and ReDim gives an empty array.
        ReDim EncoderState.Shorts01(iCountLayerLinesGoogle)
        For i = 0 To ListBox2.Items.Count - 1
            For ii = 0 To 99
                ' If Names holds a name more than once, each match adds a LengthCombo entry and
                ' the last match overwrites Shorts01(i). An item with no match leaves Shorts01(i)
                ' at 0. LengthCombo.Text ends on the last name matched.
                If RuntimeOptions.Names(ii) = ListBox2.Items(i) Then
                    EncoderState.Shorts01(i) = ii
                    kk = LengthCombo.Items.Add(RuntimeOptions.Names(ii))
                    LengthCombo.Text = RuntimeOptions.Names(ii)
                End If
            Next
        Next
        ' The groups are only ever enabled here, never disabled, so they stay enabled after the
        ' selection is cleared.
        If ListBox2.Items.Count > 0 Then
            If AppSettings3.IsReady Then
                GroupBox6.Enabled = True
                GroupBox4.Enabled = True
            End If
        End If
    End Sub


    Private Sub ShowHelpDialog(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim result As DialogResult

        ' The default GoogPalette_dl instance is shown modally, so this handler waits until the
        ' dialog closes.
        result = My.Forms.GoogPalette_dl.ShowDialog

    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If rbGall.Checked Then
            EncoderState.Short79 = 0
        Else
            EncoderState.Short79 = 1
        End If
        ' Val returns 0 for blank or non-numeric text in TextBox2. CSng on TextBox1 instead
        ' throws, which leaves the fields assigned before it already set and the form still open.
        EncoderState.Factor27 = Val(TextBox2.Text)
        If FirstOptionRadio.Checked Then
            EncoderState.Short80 = 0
        Else
            EncoderState.Short80 = 1
        End If
        EncoderState.Factor28 = CSng(TextBox1.Text)
        ' Callers get these settings only through EncoderState, because the dialog result set here
        ' is Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

#End Region




End Class
End Namespace
