' Dialog that sets the B-scan view of the active scan window: how many traces to show, given as a
' count or as a distance, and which sample window to show, given in samples or in nanoseconds. On
' load it translates its labels, reads the current settings from the active MainForm's labels, and
' stores SampleCount and TimeRangeNs in shared globals. The unit radio buttons convert the start
' and end boxes in place between samples and nanoseconds. On OK it turns the boxes into a start
' and end sample whose span is a multiple of four, writes the results back to the MainForm,
' resizes Factors03 and asks the form to redraw.
Imports System.Globalization
Imports App

Namespace PelmeLin
Public Class ViewNew
    ''' <summary>
    ''' Translated unit text, filled by SMPLANGA; ChangeMet is shown in trace mode and ChangeSamp in
    ''' distance mode.
    ''' </summary>
    Dim ChangeMet As String
    Dim ChangeSamp As String
    ''' <summary>
    ''' Current start and end sample indices; load seeds them from the main form and OK writes them
    ''' back.
    ''' </summary>
    Dim trcks As Integer
    ''' <summary>
    ''' Start and end samples as read at load, used by OK to tell whether the window boxes changed.
    ''' </summary>
    Dim startPrev As Integer
    Dim trcke As Integer
    Dim endPrev As Integer
    Dim fstbl As Single
    Dim scnd As Single
    Dim tmn As Integer
    Dim tms As Integer

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim mdiActive = TryCast(EncoderState.ActiveScanForm, MainForm)
            Dim sample_S As Long
            If rbDist.Checked = True Then
                Dim sfref As String
                Dim TextBox As String
                TextBox = TextBox1.Text
                ' Val reads only a period as the decimal point, so "2,5" would give 2; the comma
                ' is swapped for a period first.
                If TextBox.Contains(",") = True Then
                    sfref = TextBox.Replace(",", ".")
                Else
                    sfref = TextBox1.Text
                End If


                TextBox1.Text = sfref
                ' Distance times scans per metre gives the trace count, e.g. 2.5 m at 100 scans
                ' per metre gives 250 traces.
                mdiActive.lblScansBscanGSkip.Text = Val(TextBox1.Text) * Val(lblScM.Text)
                mdiActive.lblScansBscan.Text = Val(TextBox1.Text) * Val(lblScM.Text)
                ' Buffer size is samples per trace times traces, e.g. 512 × 250 = 128000. It stays
                ' zero if neither count option is checked.
                sample_S = Globals.SampleCount * Val(mdiActive.lblScansBscan.Text)
                ' GstLabel records the count mode for the next load: "0" for distance, "1" for
                ' traces.
                mdiActive.GstLabel.Text = "0"

            End If

            If rbTraces.Checked = True Then
                mdiActive.lblScansBscanGSkip.Text = Val(TextBox1.Text)
                mdiActive.lblScansBscan.Text = Val(TextBox1.Text)
                sample_S = Globals.SampleCount * Val(TextBox1.Text)
                mdiActive.GstLabel.Text = "1"
            End If

            ' If both boxes still hold the values read at load, the window is not recomputed and
            ' trcks and trcke keep those values.
            If startPrev = Val(txtStart.Text) And endPrev = Val(txtEnd.Text) Then GoTo stps
            Dim d1 As Integer
            Dim ls As Integer
            Dim iter As Integer
            d1 = Val(txtStart.Text)

            If rbTime.Checked = True Then
                ' Nanoseconds become a sample index as ns × SampleCount / TimeRangeNs. With 512 samples
                ' over 100 ns, 50 ns gives 256.
                trcks = Val(txtStart.Text) * Globals.SampleCount / TimeRangeNs
                ' Subtracting one makes the full range end on the last index, e.g. 100 ns of 100
                ' with 512 samples gives 511.
                trcke = CInt(Val(txtEnd.Text) * Globals.SampleCount / TimeRangeNs - 1)

                ' A start outside the open range (0, SampleCount) falls back to the first sample. An
                ' end outside it falls back to the whole window.
                If trcks <= 0 Or trcks >= Globals.SampleCount Then
                    trcks = 0
                    txtStart.Text = 0
                End If
                If trcke >= Globals.SampleCount Or trcke <= 0 Then
                    ' In time mode the fallback end is SampleCount, while in sample mode it is
                    ' SampleCount − 1.
                    trcke = Globals.SampleCount
                    txtEnd.Text = TimeRangeNs
                End If
            End If

            If rbSamp.Checked = True Then

                trcks = d1
                trcke = Val(txtEnd.Text)

                If trcks <= 0 Or trcks >= Globals.SampleCount Then
                    trcks = 0
                    txtStart.Text = 0
                End If
                If trcke >= Globals.SampleCount Or trcke <= 0 Then
                    trcke = Globals.SampleCount - 1
                    txtEnd.Text = Globals.SampleCount - 1
                End If

            End If

            '''''''''''''''''''''DontTouch

            ls = trcke - trcks
            ' When the span is not a multiple of four, the end moves up one sample at a time, for
            ' at most eleven tries. For example, 0 to 509 becomes 0 to 512. Once the end reaches
            ' SampleCount it stays there and the start moves down instead.
            If ls / 4 <> Fix(ls / 4) Then

                For iter = 0 To 10 Step 1
                    trcke = trcke + 1
                    If trcke > Globals.SampleCount Then
                        trcke = Globals.SampleCount
                        trcks = trcks - 1
                    End If

                    ls = trcke - trcks
                    If ls / 4 = Fix(ls / 4) Then
                        Exit For
                    End If
                Next

            End If
' Reached either after recomputing the window or directly when it is unchanged.
stps:
            mdiActive.lblDoZoom.Text = "0"
            mdiActive.picBscan_Zoom.Visible = False
            ' Sample indices go back to nanoseconds, e.g. 0 to 512 with 512 samples over 100 ns
            ' gives 0 to 100.
            Dim RangeStart As Single = trcks * TimeRangeNs / Globals.SampleCount
            Dim RangeEnd As Single = trcke * TimeRangeNs / Globals.SampleCount

            mdiActive.lblStart.Text = trcks
            mdiActive.lblEnd.Text = trcke
            mdiActive.lblRange_start.Text = RangeStart
            mdiActive.lblRange_end.Text = RangeEnd
            mdiActive.GetValue()

            ' ReDim without Preserve drops the old contents; the upper bound sample_S gives
            ' sample_S + 1 elements.
            ReDim Factors03(sample_S)
            mdiActive.UppdateLocalSettings()
            mdiActive.UppdateMarkerInformation()
            mdiActive.UppdateLocalSettings()
            mdiActive.ChangeView()

            mdiActive.picWattefall.Refresh()

        End If
        ' OK is returned even when the active child is not a MainForm and nothing was changed.
        DialogResult = DialogResult.OK

        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ViewNew_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load


        ' Runs first so that ChangeMet and ChangeSamp hold translated text before they are put in
        ' lblMt below.
        SMPLANGA()

        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        Dim CInfo As System.Globalization.CultureInfo = New Globalization.CultureInfo("en-GB")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = CInfo
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim mdiActive = TryCast(EncoderState.ActiveScanForm, MainForm)
            lblScM.Text = mdiActive.lblScMet.Text
            ' "1" means trace-count mode, as written by OK; "0" means distance mode.
            If mdiActive.GstLabel.Text = 1 Then
                rbTraces.Checked = True
                TextBox1.Text = lblTr.Text
                lblMt.Text = ChangeMet
            End If
            ' Distance mode needs a nonzero scans-per-metre value, because the trace count is
            ' divided by it.
            rbDist.Enabled = mdiActive.lblScMet.Text <> 0
            If mdiActive.lblScMet.Text <> 0 Then
                If mdiActive.GstLabel.Text = 0 Then
                    rbDist.Checked = True
                    Dim refDist As Single
                    ' Trace count over scans per metre gives metres, e.g. 200 traces at 100 scans
                    ' per metre gives 2.00.
                    refDist = Val(lblTr.Text) / Val(lblScM.Text)
                    TextBox1.Text = Format(refDist, "0.00")
                    lblMt.Text = ChangeSamp
                End If
            End If

            trcks = Val(mdiActive.lblStart.Text)
            trcke = Val(mdiActive.lblEnd.Text)
            startPrev = trcks
            endPrev = trcke
            fstbl = Val(mdiActive.lblRange_start.Text)
            scnd = Val(mdiActive.lblRange_end.Text)

            ' These shared globals are set here and then used by OK and by both unit radio
            ' handlers.
            Globals.SampleCount = (mdiActive.lblSampl.Text)
            TimeRangeNs = (mdiActive.lblRange.Text)

            tmn = mdiActive.lblRange_start.Text
            tms = mdiActive.lblRange_end.Text

            ' Which branch runs depends on the unit option checked when the form opens.
            If rbTime.Checked = True Then
                txtStart.Text = Format(fstbl, "0.00")
                txtEnd.Text = Format(scnd, "0.00")
            End If
            If rbSamp.Checked = True Then
                txtStart.Text = trcks
                txtEnd.Text = trcke
            End If

        End If
    End Sub

    Private Sub rbTraces_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTraces.CheckedChanged
        If rbTraces.Checked = True Then
            lblMt.Text = ChangeMet
            TextBox1.Text = lblTr.Text
        End If
    End Sub

    Private Sub rbDist_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDist.CheckedChanged
        If rbDist.Checked = True Then
            lblMt.Text = ChangeSamp
            Dim refDist As Single
            refDist = Val(lblTr.Text) / Val(lblScM.Text)
            TextBox1.Text = Format(refDist, "0.00")
        End If
    End Sub

    Private Sub rbSamp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSamp.CheckedChanged
        ' If a box does not convert, for example when it is empty, the handler ends early and
        ' leaves the boxes unchanged.
        On Error GoTo ErrorHandler
        If rbSamp.Checked = True Then

            Dim d1 As Single
            Dim d2 As Single
            d1 = txtStart.Text
            d2 = txtEnd.Text
            ' Nanoseconds become sample indices. Because trcks and trcke are Integer, the results
            ' are rounded when stored, so Fix below gets whole numbers.
            trcks = d1 * Globals.SampleCount / TimeRangeNs
            trcke = d2 * Globals.SampleCount / TimeRangeNs
            txtStart.Text = Fix(trcks)
            txtEnd.Text = Fix(trcke)

        End If
ErrorHandler:
    End Sub

    ''' <summary>
    ''' Sample indices become nanoseconds, e.g. 256 of 512 samples over 100 ns shows 50.00.
    ''' </summary>
    Private Sub rbTime_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbTime.CheckedChanged
        On Error GoTo ErrorHandler
        If rbTime.Checked = True Then
            trcks = txtStart.Text
            trcke = txtEnd.Text
            Dim d1, d2 As Single
            d1 = trcks * TimeRangeNs / Globals.SampleCount
            d2 = trcke * TimeRangeNs / Globals.SampleCount
            txtStart.Text = Format(d1, "0.00")
            txtEnd.Text = Format(d2, "0.00")
        End If
ErrorHandler:
    End Sub
    ''' <summary>
    ''' Translates each control in both group boxes whose Tag contains "&lt; " by putting the tag in
    ''' StatusText, calling Show2 and reading Value2. On Error Resume Next skips a control whose
    ''' lookup fails.
    ''' </summary>
    Private Sub SMPLANGA()
        For Each CTRL As Control In GroupBox1.Controls
            On Error Resume Next
            Dim CTRL_tag As String = CTRL.Tag
            ' A string compared with Nothing is also equal to an empty string, so controls with an
            ' empty tag are skipped as well.
            If CTRL_tag = Nothing Then
                Continue For
            ElseIf CTRL_tag.Contains("< ") Then
                StatusMessages.StatusText = CTRL.Tag
                StatusMessages.Show2()
                CTRL.Text = StatusMessages.Value2
            End If
        Next
        For Each CTRL As Control In GroupBox2.Controls
            On Error Resume Next
            Dim CTRL_tag As String = CTRL.Tag
            If CTRL_tag = Nothing Then
                Continue For
            ElseIf CTRL_tag.Contains("< ") Then
                StatusMessages.StatusText = CTRL.Tag
                StatusMessages.Show2()
                CTRL.Text = StatusMessages.Value2
            End If
        Next
        ' Two more lookups use the same StatusText, Show2 and Value2 sequence to fill the unit
        ' texts used by the radio handlers.
        StatusMessages.StatusText = "meters"
        StatusMessages.Show2()
        ChangeMet = StatusMessages.Value2
        StatusMessages.StatusText = " Meters"
        StatusMessages.Show2()
        ChangeSamp = StatusMessages.Value2
    End Sub
End Class
End Namespace
