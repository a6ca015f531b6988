' Runs a report over a range of traces. The OK handler checks the step value, sets the range
' (TextMarginLeft to TextMarginTop) and the step in EncoderState.Long23, asks for an output path,
' then calls StartReportGoogle. StartReportGoogle reads the X, Y and Z values stored after each
' trace's samples in the binary work file. It stores them in RuntimeOptions.Xs/Ys/Zs by trace
' number and in AppSettings2.Weights/Prices/Ratios packed from index 0. The range must be set
' before StartReportGoogle runs, and LoadSignalFile and ApplyChannelSettings run only after it.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class UserGoogle
    Inherits System.Windows.Forms.Form

    Private Sub RunReportButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' When transmitting with a custom step, the step must be at least 1; an empty box or a
        ' smaller value shows a message and returns before any shared state changes.
        If rbGcstep.Checked And TransmitRadioButton.Checked Then
            If TextBox2.Text = "" Or Val(TextBox2.Text) < 1 Then
                MsgBox(StringTable.DecodeString(15861), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If
        ' Without transmit, zero is accepted and only empty or negative input is rejected; Val
        ' gives 0 for text that does not start with a number, so such text passes here as zero.
        If rbGcstep.Checked And Not TransmitRadioButton.Checked Then
            If TextBox2.Text = "" Or Val(TextBox2.Text) < 0 Then
                Dim tl55 As MsgBoxResult = MsgBox(StringTable.DecodeString(15861), MsgBoxStyle.OkOnly)
                Exit Sub
            End If
        End If

        If rbGcstep.Checked = True Then
            EncoderState.Long23 = CLng(Val(TextBox2.Text))
        End If
        ' The all-traces option uses step 1 over traces 1 through TotalTraceCount - 1; if neither
        ' option is checked, the range keeps its earlier values.
        If rbGall.Checked Then
            EncoderState.Long23 = 1
            TextSettings.TextMarginLeft = 1
            TextSettings.TextMarginTop = EncoderState.TotalTraceCount - 1
        End If

        If rbGcstep.Checked = True Then
            If rbGDist.Checked = True Then
                ' In distance mode the typed distance is turned into a trace step with ScansPerMeter.
                ' For example, 2.5 * 40 = 100 traces, rounded by CLng.
                EncoderState.Long23 = CLng(Val(TextBox2.Text) * EncoderState.ScansPerMeter)

                TextSettings.TextMarginLeft = 1
                TextSettings.TextMarginTop = EncoderState.TotalTraceCount - 1


            Else
                ' In trace mode the typed value is the step as is, overwriting the value set
                ' above.
                EncoderState.Long23 = CLng(Val(TextBox2.Text))
                TextSettings.TextMarginLeft = 1
                TextSettings.TextMarginTop = EncoderState.TotalTraceCount - 1


            End If
        End If

        ' Nl is the span of the range; if dividing it by Gamma gives 2 or less, the user must
        ' confirm. For example, range 1 to 9 gives Nl = 8, and with Gamma = 4 that is 2, so the
        ' prompt appears.
        Dim Nl As Long = TextSettings.TextMarginTop - TextSettings.TextMarginLeft
        If Nl / RuntimeOptions.Gamma <= 2 Then
            Dim t As String = StringTable.DecodeString(15486)
            If MsgBox(t, MsgBoxStyle.OkCancel, StringTable.DecodeString(15571)) = MsgBoxResult.Cancel Then Exit Sub
        End If

        EncoderState.Flag49 = True
        SaveDialog.Filter = StringTable.DecodeString(73461)
        SaveDialog.InitialDirectory = EncoderState.GoogleEarthFolder
        SaveDialog.ShowDialog()
        ' The dialog result is not checked; an empty FileName leaves OverrideText with its earlier
        ' path.
        If SaveDialog.FileName <> "" Then AppSettings2.OverrideText = SaveDialog.FileName


        If File.Exists(AppSettings2.OverrideText) Then

            ' Show2 is called after each StatusText is set, and Value2 is read back as the
            ' resulting message; the two messages are joined into the overwrite prompt.
            StatusMessages.StatusText = StringTable.DecodeString(15369)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(15384)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            ' The existing file is deleted only on OK; Cancel exits before Separator, Flag38 or
            ' any report state is set.
            If MsgBox(StatusMessages.PreviousMessage & StringTable.DecodeString(15399) & StatusMessages.LastMessage, MsgBoxStyle.OkCancel, StringTable.DecodeString(4922)) = MsgBoxResult.Ok Then Kill(AppSettings2.OverrideText) Else ProgressIndicator.Visible = False : Exit Sub
        End If
        AppSettings2.Separator = AppSettings2.OverrideText

        ProgressIndicator.Visible = True
        If TextSettings.ShowGrid = True Then
            SaveDialog.Filter = StringTable.DecodeString(73461)
            SaveDialog.InitialDirectory = TextSettings.DisplayAuthor & StringTable.DecodeString(11907) & StatusMessages.FileName
        End If

        EncoderState.Flag38 = True

        AppSettings2.FooterText = cbWidth.Text

        ' The order matters: the position arrays are filled first, then the optional signal reload
        ' marks settings dirty, and channel settings are applied last.
        StartReportGoogle()
        If CheckBox3.Checked Then
            AppSettings2.IsDirty = True
            LoadSignalFile()
        End If
        ApplyChannelSettings()
    End Sub

    Public Sub StartReportGoogle()
        Dim recordPos, lineIndex As Long
        Dim sampleValue As Single
        Dim outputFile As String
        Dim sourceName As String = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        ' Positions are read only when ActiveScanForm is a MainForm.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim mainFrm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
            My.Forms.MDIParent1.DonTDraw()
            Dim lineCount As Long = TextSettings.TextMarginTop - TextSettings.TextMarginLeft - 1
            ' These arrays are indexed by trace number, so TextMarginTop must not exceed TotalTraceCount.
            RuntimeOptions.Xs = New Double(EncoderState.TotalTraceCount) {}
            RuntimeOptions.Ys = New Double(EncoderState.TotalTraceCount) {}
            RuntimeOptions.Zs = New Double(EncoderState.TotalTraceCount) {}
            ' FreeFile supplies an unused file number for the FileOpen, FileGet and LOF calls;
            ' FileClose below releases it.
            Dim fileNumber As Integer = FreeFile()
            FileOpen(fileNumber, EncoderState.WorkFilePath, OpenMode.Binary)
            ProgressIndicator.Visible = True
            ' The maximum is TextMarginTop + 2, so the value set to lineIndex in the loop stays in
            ' range.
            ProgressIndicator.Maximum = CInt(TextSettings.TextMarginTop + 2)
            ProgressIndicator.Minimum = 0
            ProgressIndicator.Value = 0
            Dim pointIndex As Integer = 0
            ' recordPos first serves as the upper bound, so each packed array has one slot per
            ' trace in the range.
            recordPos = TextSettings.TextMarginTop - TextSettings.TextMarginLeft
            AppSettings2.Weights = New Double(CInt(recordPos)) {}
            AppSettings2.Prices = New Double(CInt(recordPos)) {}
            AppSettings2.Ratios = New Double(CInt(recordPos)) {}
            For lineIndex = TextSettings.TextMarginLeft To TextSettings.TextMarginTop
                Application.DoEvents()
                ' Each trace record is (SampleCount + 4) * 4 bytes: SampleCount four-byte samples followed
                ' by X, Y and Z. The +1 is there because FileGet positions start at 1. For
                ' example, with SampleCount = 512 a record is 2064 bytes, so X of trace 2 is read at 2
                ' * 2064 + 1 + 2048 = 6177.
                recordPos = lineIndex * ((EncoderState.SampleCount + 4) * 4) + 1 + EncoderState.SampleCount * 4
                ProgressIndicator.Value = CInt(lineIndex)
                ' A trace is read only when its whole record fits in the file. Shorter files leave
                ' zeros in Xs/Ys/Zs and do not advance pointIndex, so the packed arrays hold only
                ' traces that were read.
                If (lineIndex + 1) * ((EncoderState.SampleCount + 4) * 4) <= LOF(fileNumber) Then
                    FileGet(fileNumber, sampleValue, recordPos)
                    RuntimeOptions.Xs(CInt(lineIndex)) = sampleValue
                    AppSettings2.Weights(pointIndex) = sampleValue
                    recordPos = lineIndex * ((EncoderState.SampleCount + 4) * 4) + 1 + (EncoderState.SampleCount + 1) * 4
                    FileGet(fileNumber, sampleValue, recordPos)
                    RuntimeOptions.Ys(CInt(lineIndex)) = sampleValue
                    AppSettings2.Prices(pointIndex) = sampleValue
                    recordPos = lineIndex * ((EncoderState.SampleCount + 4) * 4) + 1 + (EncoderState.SampleCount + 2) * 4
                    FileGet(fileNumber, sampleValue, recordPos)
                    RuntimeOptions.Zs(CInt(lineIndex)) = sampleValue
                    AppSettings2.Ratios(pointIndex) = sampleValue
                    pointIndex = pointIndex + 1
                End If
            Next
            ProgressIndicator.Visible = False
            FileClose(fileNumber)
            outputFile = AppSettings2.OverrideText
        End If
        ' Focus goes back to txtM even when the active form is not a MainForm and nothing was
        ' read.
        My.Forms.MDIParent1.txtM.Focus()
    End Sub
End Class
End Namespace
