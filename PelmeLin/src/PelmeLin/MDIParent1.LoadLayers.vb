' Loads a comma-separated layer file into the shared layer tables, and switches the active
' MainForm child between the layer split view and the plain profile view. LoadLayerFile reads the
' whole file and copies it into a text grid sized by the first row. From that grid it fills Matrix
' with layer positions scaled to samples, and also fills RuntimeOptions.Grid, Names, Levels and
' cmbLayersN, using one four-field group per layer. RemoveSelectedLayer and ShowLayersView undo
' the split layout the loader sets up when RuntimeOptions.Closed is on, and the remover also
' blanks one Matrix row. The three button handlers return at once unless the active MDI child is a
' MainForm, and call DonTDraw before changing shared state.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row 0 gives the layer names and each later row is one trace. After one leading field, each
    ''' layer takes four fields: position at offset 1, level at 2 and grid value at 3, while the
    ''' fourth field of each group is not read.
    ''' </summary>
    Private Sub LoadLayerFile(sender As Object, e As EventArgs) Handles btnLoadL.Click
        Dim ResolutionString As String
        Dim TotalLines As Int64
        Dim xDim As Int64
        Dim xLine() As String
        Dim Xdummy As String
        Dim k1 As Int32
        Dim k As Int32
        Dim Pos1 As Int64
        Dim Pos2 As Int64
        Dim tmp As Single
        Dim DUMPARRAY(1, 1) As String
        Dim c As MainForm

        ActiveScanForm = Me.ActiveMdiChild
        ' Any other child type, or no child at all, exits before anything is changed.
        If (TypeOf (ActiveScanForm) Is MainForm) Then c = ActiveScanForm Else Exit Sub

        DonTDraw()

        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = DecodeString(56890)

        ' Only when ShowGrid is set does the dialog start in a folder built from DisplayAuthor and
        ' ProjectFolder, with the same decoded separator after each.
        If ShowGrid Then OpenFileDialog1.InitialDirectory = DisplayAuthor & DecodeString(11907) & ProjectFolder & DecodeString(11907)

        OpenFileDialog1.ShowDialog()

        ' Cancelling the dialog leaves FileName empty, so no file is read and no table is changed.
        If OpenFileDialog1.FileName = "" Then Exit Sub

        Dim file As StreamReader
        file = System.IO.File.OpenText(OpenFileDialog1.FileName)

        c.lblLayerFile.Text = My.Computer.FileSystem.GetName(OpenFileDialog1.FileName)

        '----------------------------------------------------- read layer file 
        Dim allDatastring() As String

        ' The file is read in full and closed before any parsing, so the reader is not held open
        ' during the loops.
        allDatastring = file.ReadToEnd().Split(Environment.NewLine)
        file.Close()

        TotalLines = UBound(allDatastring)
        xLine = allDatastring(0).Split(",")
        ' xDim is the last field index of row 0, so a row of 13 fields gives 12.
        xDim = UBound(xLine)

        ' Row 0 holds names and data starts at row 1, whose levels stand for every row. Three or
        ' fewer split entries are refused.
        If TotalLines <= 2 Then
            StatusMessages.StatusText = DecodeString(22868)
            Show2()
            MsgBox(Value2, MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' A row 0 with fewer than five fields cannot hold the leading field plus one four-field
        ' group, and gets the same message.
        If xDim < 4 Then
            StatusMessages.StatusText = DecodeString(22868)
            Show2()
            MsgBox(Value2, MsgBoxStyle.OkOnly)
            Exit Sub
        End If

        Sequence = TotalLines

        ' The width comes from the first row only, and every later row is read up to xDim or its own
        ' last field, whichever comes first.
        ReDim DUMPARRAY(TotalLines, xDim)

        ProgressBar2.Maximum = CInt(TotalLines)
        ProgressBar2.Minimum = 0
        ProgressBar2.Value = 0

        ' Cells past a shorter row's last field stay Nothing in DUMPARRAY.
        For k1 = 0 To TotalLines - 1
            xLine = allDatastring(k1).Split(",")
            For k = 0 To Math.Min(xDim, UBound(xLine))
                DUMPARRAY(k1, k) = xLine(k)
            Next
            ProgressBar2.Value = k1
        Next

        ProgressBar2.Maximum = CInt(TotalLines)
        ProgressBar2.Minimum = 0
        ProgressBar2.Value = 0

        ' Matrix has 100 layer slots and one column per split entry. Column 0 is not a trace and
        ' starts at -100 in every slot, so any slot this file does not fill keeps -100 there.
        ReDim Matrix(99, UBound(allDatastring))
        For Pos1 = 0 To 99
            Matrix(Pos1, 0) = -100
        Next

        ReDim RuntimeOptions.Grid(99, UBound(allDatastring))

        Dim cPos As Int32 = 0

        ' Row k1 holds trace k1 (Save writes trace 1 in row 1), so Matrix and Grid are both
        ' written at column k1.
        For k1 = 1 To TotalLines - 1
            cPos = 0

            For k = 1 To xDim Step 4

                ' The column loop also ends once all layer slots are used, so the slot count caps
                ' how many columns are read.
                If cPos > UBound(Matrix, 1) Then Exit For

                Pos1 = k1 : Pos2 = k - 1

                ' The field first goes through the implicit String-to-Single conversion. The
                ' replacement below runs only when UsesDecimalComma is off and the field contains
                ' the decoded marker, and then the result is reparsed with CSng.
                tmp = DUMPARRAY(k1, k)

                If Not UsesDecimalComma Then
                    Xdummy = DUMPARRAY(k1, k)
                    If InStr(Xdummy, DecodeString(4852)) > 0 Then

                        ResolutionString = Xdummy.Replace(DecodeString(4852), DecodeString(6080))
                        tmp = CSng(ResolutionString)

                    End If
                End If

                ' Fix truncates toward zero. For example, 12.5 with SampleCount 512 and
                ' TimeRangeNs 100 gives 64.0, so 64, and 12.7 gives 65.024, so 65.
                Matrix(cPos, CInt(Pos1)) = Fix((tmp * Globals.SampleCount / TimeRangeNs))
                ' Column 0 takes the slot's own index, which replaces the -100 set above in every
                ' slot this file writes.
                Matrix(cPos, 0) = cPos
                cPos = cPos + 1

            Next
            cPos = 0
            ' Grid values come from k = 3, 7, 11 and so on. They pass through Single before CLng,
            ' so fractions are rounded to whole numbers.
            For k = 3 To xDim Step 4
                If cPos > UBound(RuntimeOptions.Grid, 1) Then Exit For

                Pos1 = k1
                Pos2 = k - 1
                tmp = DUMPARRAY(k1, k)

                RuntimeOptions.Grid(cPos, CInt(Pos1)) = CLng(tmp)

                cPos = cPos + 1
            Next

            ProgressBar2.Value = k1
        Next


        ' With 13 fields in row 0, (12 - 1) / 4 gives 2.75 before it is stored, while the loops
        ' above read groups at k = 1, 5 and 9.
        RuntimeOptions.Offset = (xDim - 1) / 4

        txtAmL.Text = CStr(RuntimeOptions.Offset)

        ' Names and Levels are indexed by the same cPos counter as Matrix, so slot n here lines up
        ' with Matrix row n.
        ReDim Names(99)

        cPos = 0
        For k = 1 To xDim Step 4
            Pos1 = k - 1
            Names(cPos) = DUMPARRAY(0, k)
            cPos = cPos + 1
        Next

        ' load combo here 
        cmbLayersN.Items.Clear()

        ' The combo lists only the first Offset names, in slot order.
        For Pos1 = 0 To RuntimeOptions.Offset - 1

            cmbLayersN.Items.Add(Names(Pos1))

        Next

        cmbLayersN.Text = Names(0)

        cPos = 0
        ReDim Levels(99)
        ' Levels take the second field of each group, at k = 2, 6, 10 and so on.
        For k = 2 To xDim Step 4
            Pos1 = k - 1
            Levels(cPos) = DUMPARRAY(1, k)
            cPos = cPos + 1
        Next

        ' Dirty is set and Ready cleared. RuntimeOptions.Height, which the remover uses as the
        ' Matrix row to clear, is reset to 0.
        Dirty = True

        c.LayerLabel.Text = DecodeString(9950)

        Ready = False

        RuntimeOptions.Height = 0

        Failed = True

        ' The split view follows SplitWindowT. When it is on, the palette is hidden and the layer
        ' panels are shown before the redraw.
        If SplitWindowT.Checked Then
            RuntimeOptions.Closed = True
        Else
            RuntimeOptions.Closed = False
        End If

        If RuntimeOptions.Closed Then
            ShowOnlyBscan()

            c.ResizeMe()
            c.SplitContainer1.Refresh()

            c.Pal_Ruller.Visible = False
            c.PalettePicture.Visible = False
            c.picLayers.Visible = True
            c.picLayerG.Visible = True
            c.Llayers.Visible = True
            c.Rlayers.Visible = True

            c.Llayers.Refresh()
            c.Rlayers.Refresh()
        End If

        ProgressBar2.Value = 0

        c.REDRAW_B()
        c.picWattefall.Refresh()

    End Sub

    ''' <summary>
    ''' Leaves split view if it is on, clears the selected layer's Matrix row across all traces,
    ''' drops its combo entry and lowers Offset by one.
    ''' </summary>
    Private Sub RemoveSelectedLayer(sender As Object, e As EventArgs) Handles btnDeletelayer.Click
        Dim c As MainForm

        ActiveScanForm = Me.ActiveMdiChild
        ' From here on a failing statement is skipped and the next one runs, so the handler does
        ' not stop on an error.
        On Error Resume Next
        If (TypeOf (ActiveScanForm) Is MainForm) Then c = ActiveScanForm Else Exit Sub

        DonTDraw()

        ' The same collapse block appears in ShowLayersView and ShowProfileView2. It clears
        ' Closed, hides the file label and the four layer panels, and gives picWattefall the full
        ' height of PictureBox1.
        If RuntimeOptions.Closed Then
            RuntimeOptions.Closed = False
            Dropped = False
            Locked = True

            c.lblLayerFile.Visible = False
            c.picWattefall.Height = c.PictureBox1.Height

            c.ResizeMe()
            c.SplitContainer1.Refresh()
            c.picLayers.Visible = False
            c.picLayerG.Visible = False
            c.Llayers.Visible = False
            c.Rlayers.Visible = False

            c.ChangeView()
            c.picWattefall.Refresh()
        End If

        Dim j As Int64
        ' RuntimeOptions.Height and Rank are read only after this call, and it runs again once the
        ' combo text changes.
        GetSelectedLayer_Index()

        ' Every trace of the row, including column 0, gets the same -100 value the loader leaves
        ' in unfilled slots.
        For j = 0 To TotalTraceCount - 1
            Matrix(RuntimeOptions.Height, j) = -100
        Next

        RuntimeOptions.Offset = RuntimeOptions.Offset - 1

        cmbLayersN.Items.RemoveAt(Rank)

        ' When the last entry is removed, a decoded placeholder is put back in the combo and in
        ' Names(0), so Items(0) below exists.
        If cmbLayersN.Items.Count = 0 Then
            cmbLayersN.Items.Add(DecodeString(57075))
            Names(0) = DecodeString(57075)
            Matrix(0, 0) = 1
        End If

        cmbLayersN.EndUpdate()

        cmbLayersN.Text = cmbLayersN.Items(0)

        GetSelectedLayer_Index()

        c.ChangeView()
        c.picWattefall.Refresh()

        txtM.Focus()

    End Sub

    ''' <summary>
    ''' Leaves split view the same way RemoveSelectedLayer does, then hands off to ResetLayers; no
    ''' file is read here.
    ''' </summary>
    Private Sub ShowLayersView(sender As Object, e As EventArgs) Handles btnAddLayer.Click
        Dim c As MainForm

        ActiveScanForm = Me.ActiveMdiChild
        If (TypeOf (ActiveScanForm) Is MainForm) Then c = ActiveScanForm Else Exit Sub

        DonTDraw()

        If RuntimeOptions.Closed Then
            RuntimeOptions.Closed = False
            Dropped = False
            Locked = True

            c.lblLayerFile.Visible = False
            c.picWattefall.Height = c.PictureBox1.Height

            c.ResizeMe()
            c.SplitContainer1.Refresh()
            c.picLayers.Visible = False
            c.picLayerG.Visible = False
            c.Llayers.Visible = False
            c.Rlayers.Visible = False

            c.ChangeView()
            c.picWattefall.Refresh()
        End If

        ResetLayers()

    End Sub

    Private Sub OnMenuOpening(sender As Object, e As EventArgs)
    End Sub

    Private Overloads Sub OnFormClosing(sender As Object, e As EventArgs)
    End Sub

    ''' <summary>
    ''' The view toggles are set to profile-only first, so they change even when the active child is
    ''' not a MainForm.
    ''' </summary>
    Private Sub ShowProfileView2(sender As Object, e As EventArgs)

        ShowProfileT.Checked = True
        OnlyLayersT.Checked = False
        SplitWindowT.Checked = False
        ActiveScanForm = Me.ActiveMdiChild

        If TypeOf (ActiveScanForm) Is MainForm Then
            Dim CC As MainForm = ActiveScanForm
            Flag33 = True
            Locked = True
            If RuntimeOptions.Closed Then
                RuntimeOptions.Closed = False
                Dropped = False
                Locked = True
                CC.lblLayerFile.Visible = False
                CC.picWattefall.Height = CC.PictureBox1.Height

                CC.ResizeMe()
                CC.SplitContainer1.Refresh()
                CC.picLayers.Visible = False
                CC.picLayerG.Visible = False
                CC.Llayers.Visible = False
                CC.Rlayers.Visible = False

                CC.ChangeView()
                CC.picWattefall.Refresh()
            End If

            ' This redraws with REDRAW_B whether or not the split view was open.
            CC.REDRAW_B()
        End If

        ' Focus returns to txtM in every case, including when no MainForm is active.
        txtM.Focus()

    End Sub

    Private Overloads Sub OnMdiChildActivate(sender As Object, e As EventArgs)
    End Sub

    Private Sub OnTextBoxChanged(sender As Object, e As EventArgs)
    End Sub

End Class
End Namespace
