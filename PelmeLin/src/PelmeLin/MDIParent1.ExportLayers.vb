' Handles the form's layer tools: switching the layer mode, starting and stopping a layer search,
' and exporting found layers to a text file. The mode handler shows or hides the search controls
' and records the chosen mode in RuntimeOptions. The search handler turns the typed value into a
' sample threshold before calling FindLayer. The stop handler sets RuntimeOptions.Running to True,
' the flag the search handler clears first. The export reads RuntimeOptions.Matrix, Levels, Grid
' and Names, converts sample positions back to time with the same TimeRangeNs/SampleCount ratio,
' and writes a header line plus one line per trace.
Imports System.Threading.Thread
Imports System.IO
Imports System
Imports System.IO.Directory
Imports System.IO.Path
Imports VB = Microsoft.VisualBasic
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits System.Windows.Forms.Form

    Private Sub OnLayerModeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLayerMode.SelectedIndexChanged
        ' Items are matched by their text, not by SelectedIndex. Only the first item shows the
        ' search controls. Text matching none of the first three items leaves PreviousLayerMode at
        ' its old value.
        If cmbLayerMode.Text = cmbLayerMode.Items.Item(0) Then
            ToolStripLabel4.Visible = True
            txtSignalBred.Visible = True
            cmbPhaseD.Visible = True
            cmdFindL.Visible = True
            txtTraces.Visible = True
            RuntimeOptions.PreviousLayerMode = 0
        Else
            ToolStripLabel4.Visible = False
            txtSignalBred.Visible = False
            cmbPhaseD.Visible = False
            cmdFindL.Visible = False
            ' The stop button is hidden only here. Showing the search controls again leaves it
            ' hidden until a search starts.
            btnStop.Visible = False
            txtTraces.Visible = False
            ProgressBar2.Value = 0
        End If

        If cmbLayerMode.Text = cmbLayerMode.Items.Item(1) Then
            DonTDraw()
            RuntimeOptions.PreviousLayerMode = 1
        End If

        If cmbLayerMode.Text = cmbLayerMode.Items.Item(2) Then
            DonTDraw()
            RuntimeOptions.PreviousLayerMode = 2
        End If

        ' Width ends up holding the mode number 0, 1 or 2, copied from PreviousLayerMode.
        RuntimeOptions.Width = RuntimeOptions.PreviousLayerMode
        ' The Boolean result of Focus is discarded; the call only returns keyboard focus to txtM.
        Dim b = txtM.Focus
    End Sub

    Private Sub ApplySignalText(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindL.Click
        ' Int08 is set before the input is checked, so it stays 1 even when the value is rejected.
        EncoderState.Int08 = 1

        Application.DoEvents()

        Dim MyText As String = txtSignalBred.Text

        If IsNumeric(MyText) Then
        Else
            ' Messages follow a fixed order throughout: set StatusText, call Show2, then read
            ' Value2 for the text to display.
            StatusMessages.StatusText = StringTable.GetString2(56875)
            Call StatusMessages.Show2()

            StatusMessages.SelectedFolderDescription = StatusMessages.Value2

            MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkOnly)

            Exit Sub
        End If

        RuntimeOptions.Pitch = CSng(MyText)

        ' The string for id 6080 is the same one the export uses to join fields. If the typed
        ' value contains it, the value is converted again with that string replaced by the one for
        ' id 4852, overwriting the first result.
        If MyText.Contains(StringTable.GetString2(6080)) = True Then
            RuntimeOptions.Pitch = CSng(MyText.Replace(StringTable.GetString2(6080), StringTable.GetString2(4852)))
        End If

        DonTDraw()

        txtSignalBred.Text = MyText

        ' Converts Pitch from time to a sample count. For example, Pitch 2 with TimeRangeNs 100
        ' and SampleCount 512 gives 2 / 100 * 512 = 10.24 samples. The export's mydi reverses this
        ' ratio.
        RuntimeOptions.Threshold = RuntimeOptions.Pitch / EncoderState.TimeRangeNs * EncoderState.SampleCount

        cmdFindL.Visible = False
        RuntimeOptions.Running = False

        ' -100 is the same value that marks a layer as left out in Matrix column 0.
        RuntimeOptions.LastLayerValue = -100
        cmdFindL.Visible = False
        btnStop.Visible = True
        ' Running is cleared and the stop button shown before FindLayer runs, so the stop handler
        ' can change the flag while the search is in progress.
        Call FindLayer()
        ' This status text is set only after FindLayer returns.
        _statusText = StringTable.GetString2(47073)
        Dim b = txtM.Focus
    End Sub

    Private Sub FinishFind(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStop.Click
        ' Setting Running to True is what this handler changes for a search that is in progress.
        RuntimeOptions.Running = True

        StatusMessages.StatusText = StringTable.GetString2(47090)

        Call StatusMessages.Show2()

        cmdFindL.Text = StatusMessages.Value2

        ' Elapsed is restored from Hold when the search is stopped.
        RuntimeOptions.Elapsed = RuntimeOptions.Hold

        cmdFindL.Visible = True

        Dim a = txtM.Focus

        Application.DoEvents()
    End Sub

    Private Sub ExportLayers(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click
        Dim MyRitePath As String
        Dim WantSave As Boolean
        Dim myLayer As Single
        Dim mydi As Single
        Dim L_Depth As Single
        Dim VariantIndex As Single

        Dim MyStange As Single

        MyRitePath = ""
        WantSave = False

        SaveDialog.Dispose()
        SaveDialog.Filter = StringTable.GetString2(56890)
        ' From here on, any runtime error is ignored and execution continues with the next
        ' statement; from the chosen file on, an error stops the export once its rows are done.
        On Error Resume Next
        ProgressBar2.Visible = True

        Dim MyStange_123 As String
        MyStange_123 = My.Computer.FileSystem.GetName(EncoderState.SourcePath2)

        ' Cancel leaves FileName as set here, so a cancelled dialog exports nothing, not to the
        ' previous export's file.
        SaveDialog.FileName = ""
        If TextSettings.ShowTree Then
            ' With the tree shown, the dialog opens in the project folder under DisplayAuthor;
            ' otherwise it opens in the encoder's target folder.
            SaveDialog.InitialDirectory = TextSettings.DisplayAuthor & StringTable.GetString2(11907) & StatusMessages.ProjectFolderName & StringTable.GetString2(11907)
            SaveDialog.ShowDialog()
        Else
            SaveDialog.InitialDirectory = EncoderState.TargetFolderPath
            SaveDialog.ShowDialog()
        End If

        ' Clears any error from setup or the dialog, so it neither ends the row loop early nor
        ' causes the finished file to be deleted.
        Err.Clear()
        If Not SaveDialog.FileName = "" Then
            If File.Exists(SaveDialog.FileName) Then
                StatusMessages.StatusText = StringTable.GetString2(15369)
                Call StatusMessages.Show2()

                StatusMessages.PreviousMessage = StatusMessages.Value2

                StatusMessages.StatusText = StringTable.GetString2(15384)

                Call StatusMessages.Show2()

                StatusMessages.LastMessage = StatusMessages.Value2

                ' On Cancel the existing file is kept and nothing is exported. The file is opened in
                ' Append mode, so OK deletes it first.
                If MsgBox(StatusMessages.PreviousMessage & StringTable.GetString2(15399) & StatusMessages.LastMessage, MsgBoxStyle.OkCancel, StringTable.GetString2(4922)) = MsgBoxResult.Ok Then
                    Kill(SaveDialog.FileName)
                Else
                    Exit Sub
                End If
            End If

            MyRitePath = SaveDialog.FileName
        End If

        ' Val gives 0 for text without a leading number. Offset 0 makes both layer loops empty, so
        ' rows then hold only trace numbers.
        RuntimeOptions.Offset = CShort(Val(txtAmL.Text))

        If Not MyRitePath = "" Then
            Dim I_Layer As Long = RuntimeOptions.Offset - 1
            Dim FileData As String = Nothing

            Dim MyLayer_Array(I_Layer) As String

            Dim myStr1, Res_Gamma As String
            Dim MyLayerI As Integer

            MyLayerI = FreeFile()

            ProgressBar2.Maximum = EncoderState.TotalTraceCount
            ProgressBar2.Minimum = 0
            ProgressBar2.Value = 0

            FileData = Nothing

            Dim MySaveData As String
            MySaveData = ""

            Dim V, MW, tmp_as As String
            Dim B1, B2, B3, B4 As String
            Dim FreeFileH As Integer

            FreeFileH = FreeFile()

            ' Append creates the file when it is missing. The overwrite prompt has already deleted
            ' any existing file, so writing always starts on an empty file.
            FileOpen(FreeFileH, MyRitePath, OpenMode.Append)

            FileData = Nothing

            FileData = StringTable.GetString2(56951)

            RuntimeOptions.Offset = CShort(Val(txtAmL.Text))

            Dim L As Long

            For L = 0 To RuntimeOptions.Offset - 1
                ' Column 0 of Matrix decides which layers are included. The export loop
                ' applies the same test, so header and rows list the same layers.
                If Not RuntimeOptions.Matrix(L, 0) = -100 Then
                    FileData = FileData & StringTable.GetString2(6080) & RuntimeOptions.Names(L) & StringTable.GetString2(56958) & MySaveData
                End If
            Next


            ' Print adds no line ending of its own, so each record is closed only by the appended
            ' string for id 6616.
            Print(FreeFileH, FileData & StringTable.GetString2(6616))

            ProgressBar2.Maximum = EncoderState.TotalTraceCount
            ProgressBar2.Minimum = 0
            ProgressBar2.Value = 0

            Dim I_Am As Long

            ' Trace 0 is never written. Rows start at trace 1 and end at TotalTraceCount - 1.
            For I_Am = 1 To EncoderState.TotalTraceCount - 1
                If Err.Number <> 0 Then Exit For
                Application.DoEvents()
                ' I_Am never exceeds TotalTraceCount, the bar's Maximum.
                ProgressBar2.Value = I_Am

                ' Each row starts with the trace number, followed by four fields per included
                ' layer.
                myStr1 = CStr(I_Am)

                Dim I_RL As Long

                For I_RL = 0 To RuntimeOptions.Offset - 1
                    If Not RuntimeOptions.Matrix(I_RL, 0) = -100 Then
                        L_Depth = System.Math.Pow(HyperbolaState.Wavelength * 0.000000001 / RuntimeOptions.Levels(I_RL), 2)

                        VariantIndex = 0.3 / (2 * L_Depth ^ 0.5)

                        ' Mode values 0 to 3 each pick a factor for MyStange and a string for
                        ' MySaveData. Any other Mode keeps the values from the previous layer.
                        If EncoderState.Mode = 0 Then
                            MyStange = VariantIndex
                            MySaveData = StringTable.GetString2(57015)
                        End If

                        If EncoderState.Mode = 1 Then
                            MyStange = VariantIndex * 100
                            MySaveData = StringTable.GetString2(57020)
                        End If

                        If EncoderState.Mode = 2 Then
                            MyStange = VariantIndex * 3.2808399
                            MySaveData = StringTable.GetString2(57027)
                        End If

                        If EncoderState.Mode = 3 Then
                            MyStange = VariantIndex * 39.3700787
                            MySaveData = StringTable.GetString2(57038)
                        End If

                        ' Converts the layer's sample position for this trace to time. For
                        ' example, sample 256 with TimeRangeNs 100 and SampleCount 512 gives 50.
                        mydi = RuntimeOptions.Matrix(I_RL, I_Am) * EncoderState.TimeRangeNs / EncoderState.SampleCount

                        V = Format(mydi, StringTable.GetString2(57049))

                        MW = V

                        If MW.Contains(StringTable.GetString2(6080)) = True Then
                            tmp_as = MW.Replace(StringTable.GetString2(6080), StringTable.GetString2(4852))
                            MW = tmp_as
                        End If

                        ' The product of the layer's VariantIndex and its time; with the values
                        ' above, 0.3 * 50 = 15.
                        myLayer = VariantIndex * mydi

                        Res_Gamma = Format(myLayer, StringTable.GetString2(57049))

                        B4 = RuntimeOptions.Grid(I_RL, I_Am)

                        ' Fields are joined with the string for id 6080. Every field value has
                        ' that string replaced by the one for id 4852, so the number of columns
                        ' per layer stays at four.
                        If B4.Contains(StringTable.GetString2(6080)) = True Then
                            tmp_as = B4.Replace(StringTable.GetString2(6080), StringTable.GetString2(4852))
                            B4 = tmp_as
                        End If

                        B2 = Res_Gamma

                        If B2.Contains(StringTable.GetString2(6080)) = True Then
                            tmp_as = B2.Replace(StringTable.GetString2(6080), StringTable.GetString2(4852))
                            B2 = tmp_as
                        End If

                        B1 = RuntimeOptions.Levels(I_RL)

                        If B1.Contains(StringTable.GetString2(6080)) = True Then
                            tmp_as = B1.Replace(StringTable.GetString2(6080), StringTable.GetString2(4852))
                            B1 = tmp_as
                        End If

                        B3 = MW & StringTable.GetString2(6080) & B1 & StringTable.GetString2(6080) & B4 & StringTable.GetString2(6080) & B2
                        myStr1 = myStr1 & StringTable.GetString2(6080) & B3
                    End If
                Next


                Print(FreeFileH, myStr1 & StringTable.GetString2(6616))

                FileData = Nothing


            Next

            ' The bar is reset and hidden only after the loop has ended, whether or not an error
            ' stopped it.
            ProgressBar2.Value = 0


            ' The file is closed before the error check below, so that Kill can delete it.
            FileClose(FreeFileH)

            ProgressBar2.Visible = False

            ' A file that cannot be replaced or written, or a layer value that fails (such as a
            ' trace past the layers' own), stops the export: the error is shown and the partly
            ' written file is deleted, not reported as exported.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Critical)
                Kill(MyRitePath)
                Exit Sub
            End If

            StatusMessages.StatusText = StringTable.GetString2(57060)

            Call StatusMessages.Show2()

            StatusMessages.SelectedFolderDescription = StatusMessages.Value2

            MsgBox(StatusMessages.SelectedFolderDescription, MsgBoxStyle.OkOnly)

            If TextSettings.ShowTree Then
                ' With the tree shown, it is rebuilt so the new file appears.
                CallNodes()
                treeFiles.Refresh()
            End If

            txtM.Focus()

        End If

        txtM.Focus()
    End Sub

    ''' <summary>
    ''' btnDone's click is passed straight to ToggleDoneState; the sender and event arguments are
    ''' not used.
    ''' </summary>
    Private Sub ReloadFiles(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDone.Click
        ToggleDoneState()
    End Sub

End Class
End Namespace
