' Manages the trace markers stored in a scan's binary work file, along with the settings for how
' markers are drawn. On load, the form fills its localized captions and combo boxes from
' PlotSettings, and a one-shot timer then runs ReadMarkers. ReadMarkers scans every trace record
' and rebuilds TickMarks, LabelTicks, mark_ant and the two counters. The navigation buttons pass
' the number in txtSearch to F_Sk, which sets ElapsedTicks to the chosen trace and scrolls the
' B-scan. AddMarker, ChangeType and DeleteMarkers each write one Single at that trace's record
' start, adjust the counters and reset ElapsedTicks to 0. ElapsedTicks must therefore be chosen
' before any write, and EncoderState.WorkFilePath must already hold the file path when ReadMarkers
' or F_Sk opens it.
Imports App

Namespace PelmeLin
''' <summary>
''' Marker manager dialog. Markers are stored in the scan file itself: the marker slot of a trace
''' holds AmplitudeMax for a system marker and -AmplitudeMax for a user marker. PlotSettings.TickMarks and
''' LabelTicks cache the trace index and type (0 system, 1 user) of each marker. CursorTime and
''' NoSelection count system and user markers minus one, so -1 means none and every display adds 1.
''' </summary>
Public Class MarkersTools
    ''' <summary>
    ''' User_SIZER and User_LINER receive the TopMargin and RightMargin indices when the form loads.
    ''' </summary>
    Dim User_SIZER As Int16
    Dim User_LINER As Int16
    ''' <summary>
    ''' R_r, R_g and R_b hold the red, green and blue parts of the colour shown on ColorR, kept in
    ''' PlotSettings as PlotWidth, PlotHeight and GridCount.
    ''' </summary>
    Dim R_r As Int32
    Dim R_g As Int32
    Dim R_b As Int32
    ''' <summary>
    ''' User_Sir is a copy of PlotSettings.MarkerSize taken at load.
    ''' </summary>
    Dim User_Sir As Int16
    Dim User_SIZEU As Int16
    Dim User_LINEU As Int16
    ''' <summary>
    ''' U_r, U_g and U_b receive the colour parts kept in MinX, MaxX and MinY at load; ColorU shows
    ''' the combined colour.
    ''' </summary>
    Dim U_r As Int32
    Dim U_g As Int32
    Dim U_b As Int32
    ''' <summary>
    ''' User_ShowU is a copy of PlotSettings.Precision taken at load.
    ''' </summary>
    Dim User_ShowU As Int16
    ''' <summary>
    ''' Holds the Label3 caption chosen at load; the caption depends on whether LastDrawTicks and
    ''' StartTicks are zero.
    ''' </summary>
    Dim click_text As String
    ''' <summary>
    ''' Set to True by SetUp once settings are applied, and set back to False by every edit handler
    ''' and write method.
    ''' </summary>
    Dim search_inn As Boolean = False
    ''' <summary>
    ''' mem and mem_2 are cut back to a single element each time ReadMarkers finds markers to read.
    ''' </summary>
    Dim mem() As Long
    Dim mem_2() As Long
    ''' <summary>
    ''' Total marker count. Unlike CursorTime and NoSelection it is a plain count, so 0 means none.
    ''' It starts at -1 until ReadMarkers sets it to 0 and counts; AddMarker, DeleteMarkers and
    ''' Reord_M keep it in step.
    ''' </summary>
    Dim mark_ant As Long = -1
    ''' <summary>
    ''' Type of the marker at ElapsedTicks as found by F_Sk: 0 for system, 1 for user, 2 for a trace
    ''' with no marker. DeleteMarkers uses it to pick which counter to lower.
    ''' </summary>
    Dim type_in_danger As Int16
    ''' <summary>
    ''' Trace index that AddMarker has just written and that Reord_M must still insert into
    ''' TickMarks; -1 means nothing is pending.
    ''' </summary>
    Dim last_pos As Long = -1

    ''' <summary>
    ''' Localized strings filled by Load_marker_ref. click_ref3, click_ref0 and click_ref5 are the
    ''' Label3 captions for a system marker, a user marker and no marker. Button7 compares
    ''' Label3.Text with them to learn the current type.
    ''' </summary>
    Dim click_ref0 As String
    Dim click_ref3 As String
    Dim click_ref5 As String
    Dim click_ref17 As String
    ''' <summary>
    ''' click_ref17 to click_ref20 are the four size entries and click_ref11 to click_ref13 the
    ''' three line entries. Their order in each combo matches the index stored in PlotSettings.
    ''' </summary>
    Dim click_ref18 As String
    Dim click_ref19 As String
    Dim click_ref20 As String
    Dim click_ref11 As String
    Dim click_ref12 As String
    Dim click_ref13 As String

    ''' <summary>
    ''' Set to True by Button8 just before the form closes, and to False by Button6 before the add
    ''' dialog opens.
    ''' </summary>
    Dim click_ref As Boolean = False

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' R_r, R_g and R_b hold the colour read in ExamineForm_Load or picked in ColorR_Click,
        ' and User_Sir the value read at load. They are written
        ' back before SetUp applies the combo and checkbox state.
        PlotSettings.PlotWidth = R_r
        PlotSettings.PlotHeight = R_g
        PlotSettings.GridCount = R_b
        PlotSettings.MarkerSize = User_Sir
        ' SetUp then sets MarkerSize again from chRmar, so the checkbox, not User_Sir, decides the
        ' value that is kept.
        SetUp()
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub ExamineForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Closing returns the selected trace index to 0, the same value each write method leaves
        ' behind.
        PlotSettings.ElapsedTicks = 0
    End Sub

    Private Sub ExamineForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The form stays hidden while its captions and lists are filled, and is shown at the end
        ' of this handler.
        Me.Visible = False
        StatusMessages.StatusText = "lng_Marker_manager"
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2


        '-------------------------------------------------------------------------------------------------------------------->
        Call Load_marker_ref()
        '<-------------------------------------------------------------------------------------------------------------------->
        Dim CI As New System.Globalization.CultureInfo("en-US")
        ' Makes en-US the default culture for threads of the application domain.
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = CI

        txtSearch.Text = "0"

        ' Both counters start at -1, meaning none, until the timer runs ReadMarkers.
        PlotSettings.CursorTime = -1
        PlotSettings.NoSelection = -1

        ' The three checks run in order, so the last one that matches wins. LastDrawTicks = 0 with
        ' StartTicks = 5 leaves click_ref0, and StartTicks = 0 alone gives click_ref3. When both
        ' are 0, the form switches to single-trace mode with click_ref5 and clears both marker
        ' checkboxes; ReadMarkers treats this same case as having no markers.
        If PlotSettings.LastDrawTicks = 0 Then
            rbsM.Checked = True
            rbSt.Checked = False
            click_text = click_ref0
            Label3.Text = click_text
        End If
        If PlotSettings.StartTicks = 0 Then
            rbsM.Checked = True
            rbSt.Checked = False
            click_text = click_ref3
            Label3.Text = click_text
        End If
        If PlotSettings.LastDrawTicks = 0 And PlotSettings.StartTicks = 0 Then
            rbsM.Checked = False
            rbSt.Checked = True
            click_text = click_ref5
            Label3.Text = click_text
            chRmar.Checked = False
            chUmar.Checked = False
        End If

        If PlotSettings.IsZoomed = True Then CheckBox1.Checked = True Else CheckBox1.Checked = False

        cmbSizeR.Items.Clear()
        ' Entries are added in index order 0 to 3, so TopMargin indexes the list directly and
        ' SetUp maps the text back to the same number. TopMargin must be 0 to 3 here, or the Items
        ' lookup throws.
        Dim x1 As Integer = cmbSizeR.Items.Add(click_ref17)
        Dim x2 As Integer = cmbSizeR.Items.Add(click_ref18)
        Dim x3 As Integer = cmbSizeR.Items.Add(click_ref19)
        Dim x4 As Integer = cmbSizeR.Items.Add(click_ref20)
        cmbSizeR.Text = cmbSizeR.Items(PlotSettings.TopMargin)
        User_SIZER = PlotSettings.TopMargin
        User_LINER = PlotSettings.RightMargin
        cmbLineR.Items.Clear()

        ' Three line entries, so RightMargin must be 0 to 2 for the lookup below.
        Dim xl1 As Integer = cmbLineR.Items.Add(click_ref11)
        Dim xl2 As Integer = cmbLineR.Items.Add(click_ref12)
        Dim xl3 As Integer = cmbLineR.Items.Add(click_ref13)
        cmbLineR.Text = cmbLineR.Items(PlotSettings.RightMargin)


        ' The colour parts are kept so OK_Button_Click can write them back; the button itself
        ' shows the combined AxisColor.
        R_r = PlotSettings.PlotWidth
        R_g = PlotSettings.PlotHeight
        R_b = PlotSettings.GridCount
        ColorR.BackColor = PlotSettings.AxisColor
        User_Sir = PlotSettings.MarkerSize
        ' chRmar is checked for any nonzero MarkerSize.
        If PlotSettings.MarkerSize = 0 Then chRmar.Checked = False Else chRmar.Checked = True

        cmbSizeU.Items.Clear()
        ' The user-marker side repeats the same layout: LineStyle indexes the four size entries (0
        ' to 3) and FontSize indexes the three line entries (0 to 2).
        Dim xi1 As Integer = cmbSizeU.Items.Add(click_ref17)
        Dim xi2 As Integer = cmbSizeU.Items.Add(click_ref18)
        cmbSizeU.Items.Add(click_ref19)
        Dim xi4 As Integer = cmbSizeU.Items.Add(click_ref20)
        cmbSizeU.Text = cmbSizeU.Items(PlotSettings.LineStyle)
        User_SIZEU = PlotSettings.LineStyle
        cmbLineU.Items.Clear()
        Dim xli1 As Integer = cmbLineU.Items.Add(click_ref11)
        Dim xli2 As Integer = cmbLineU.Items.Add(click_ref12)
        Dim xli3 As Integer = cmbLineU.Items.Add(click_ref13)
        cmbLineU.Text = cmbLineU.Items(PlotSettings.FontSize)
        User_LINEU = PlotSettings.FontSize

        U_r = PlotSettings.MinX
        U_g = PlotSettings.MaxX
        U_b = PlotSettings.MinY
        ColorU.BackColor = PlotSettings.GridColor
        User_ShowU = PlotSettings.Precision
        ' chUmar is checked for any nonzero Precision.
        If PlotSettings.Precision = 0 Then chUmar.Checked = False Else chUmar.Checked = True

        ' The timer delays ReadMarkers until after Load returns; its Tick handler disables the
        ' timer, so markers are read once per load.
        Timer1.Enabled = True
        StatusMessages.StatusText = "lng_save_marker_info"
        StatusMessages.Show2()
        Me.info.Text = StatusMessages.Value2
        Me.Visible = True
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' An entry below 1 does nothing, and that includes the "0" that txtSearch holds after
        ' every reset.
        If Val(txtSearch.Text) < 1 Then Exit Sub
        If rbsM.Checked = True Then
            ' In marker-list mode the entry is a 1-based position, so entry 3 gives Mark_po = 2.
            ' ChangeType itself writes at ElapsedTicks, which F_Sk set from TickMarks at that same
            ' position.
            Dim Mark_po As Int16 = Val(txtSearch.Text) - 1
            ' Label3 shows the current type. A system caption (click_ref3) turns the marker into a
            ' user marker, and a user caption (click_ref0) turns it into a system marker.
            ' ZoomFactor carries the value ChangeType will write to the file.
            If Label3.Text = click_ref3 Then
                Label3.Text = click_ref0
                type_in_danger = 1
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
                PlotSettings.LabelTicks(Mark_po) = 1
                ChangeType()
                search_inn = False
            ElseIf Label3.Text = click_ref0 Then
                Label3.Text = click_ref3
                PlotSettings.LabelTicks(Mark_po) = 0
                type_in_danger = 0
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
                ChangeType()
                search_inn = False
            End If
        End If


        If rbsM.Checked = False Then
            ' In single-trace mode the entry is a trace number. The matching LabelTicks entry is
            ' therefore found by searching TickMarks for ElapsedTicks, and the first match is
            ' updated.
            Dim Mark_po As Int16 = Val(txtSearch.Text) - 1
            If Label3.Text = click_ref3 Then
                Label3.Text = click_ref0
                type_in_danger = 1
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1

                Dim ft As Integer
                For ft = 0 To UBound(PlotSettings.TickMarks)
                    If PlotSettings.TickMarks(ft) = PlotSettings.ElapsedTicks Then
                        PlotSettings.LabelTicks(ft) = 1
                        Exit For
                    End If

                Next

                ChangeType()
                search_inn = False
            ElseIf Label3.Text = click_ref0 Then
                Label3.Text = click_ref3
                Dim ft As Integer
                For ft = 0 To UBound(PlotSettings.TickMarks)
                    If PlotSettings.TickMarks(ft) = PlotSettings.ElapsedTicks Then
                        PlotSettings.LabelTicks(ft) = 0
                        Exit For
                    End If
                Next


                type_in_danger = 0
                PlotSettings.ZoomFactor = EncoderState.AmplitudeMax
                ChangeType()
                search_inn = False
            End If
        End If

    End Sub

    Private Sub SetUp()
        ' Each combo's text is matched against its localized entries. Text that matches no entry
        ' leaves the previous index in PlotSettings.
        If cmbSizeR.Text = click_ref17 Then PlotSettings.TopMargin = 0
        If cmbSizeR.Text = click_ref18 Then PlotSettings.TopMargin = 1
        If cmbSizeR.Text = click_ref19 Then PlotSettings.TopMargin = 2
        If cmbSizeR.Text = click_ref20 Then PlotSettings.TopMargin = 3

        If cmbLineR.Text = click_ref11 Then PlotSettings.RightMargin = 0
        If cmbLineR.Text = click_ref12 Then PlotSettings.RightMargin = 1
        If cmbLineR.Text = click_ref13 Then PlotSettings.RightMargin = 2

        ' MarkerSize and LeftMargin are always set as opposite flags: 1 and 0 when chRmar is
        ' checked, 0 and 1 when it is not.
        If chRmar.Checked = False Then
            PlotSettings.MarkerSize = 0
            PlotSettings.LeftMargin = 1
        Else
            PlotSettings.MarkerSize = 1
            PlotSettings.LeftMargin = 0
        End If

        If cmbSizeU.Text = click_ref17 Then PlotSettings.LineStyle = 0
        If cmbSizeU.Text = click_ref18 Then PlotSettings.LineStyle = 1
        If cmbSizeU.Text = click_ref19 Then PlotSettings.LineStyle = 2
        If cmbSizeU.Text = click_ref20 Then PlotSettings.LineStyle = 3

        If cmbLineU.Text = click_ref11 Then PlotSettings.FontSize = 0
        If cmbLineU.Text = click_ref12 Then PlotSettings.FontSize = 1
        If cmbLineU.Text = click_ref13 Then PlotSettings.FontSize = 2

        ColorU.BackColor = PlotSettings.GridColor
        ' Precision follows chUmar in the same way: 1 when checked, 0 when not.
        If chUmar.Checked = False Then PlotSettings.Precision = 0 Else PlotSettings.Precision = 1

        search_inn = True

        ' The other handlers act on ActiveScanForm, so this refreshes it to the active MDI child. If the
        ' active child is not a MainForm, nothing is redrawn.
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ParentForm As MainForm = EncoderState.ActiveScanForm

            ' The colour parts are shown as plain numbers on the scan form's labels.
            ParentForm.RightRedLabel.Text = PlotSettings.PlotWidth
            ParentForm.RightGreenLabel.Text = PlotSettings.PlotHeight
            ParentForm.SecondRedLabel.Text = PlotSettings.GridCount

            ParentForm.UpperRedLabel.Text = PlotSettings.MinX
            ParentForm.UpperGreenLabel.Text = PlotSettings.MaxX
            ParentForm.UpperBlueLabel.Text = PlotSettings.MinY
            ' Clears the marker text and removes the context menu of the picture box before the
            ' display is rebuilt.
            ParentForm.lblInMarker.Text = ""
            ParentForm.picWattefall.ContextMenuStrip = Nothing

            ' The picture box is repainted both before and after the marker, settings and view
            ' updates.
            ParentForm.picWattefall.Refresh()
            ParentForm.UppdateMarkerInformation()
            ParentForm.UppdateLocalSettings()
            ParentForm.ChangeView()

            ParentForm.picWattefall.Refresh()
        End If
    End Sub

    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' Applies the current choices without closing the dialog.
        SetUp()
    End Sub

    Private Sub chRmar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chRmar.CheckedChanged
        ' Each edit to a combo, checkbox or colour marks the settings as not yet applied.
        search_inn = False
    End Sub

    Private Sub cmbSizeR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSizeR.SelectedIndexChanged
        search_inn = False
    End Sub

    Private Sub cmbLineR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLineR.SelectedIndexChanged
        search_inn = False
    End Sub

    ''' <summary>
    ''' Opens the colour dialog. On OK, the three parts are stored in PlotWidth, PlotHeight and
    ''' GridCount and combined into AxisColor. They are also copied into R_r, R_g and R_b, so
    ''' OK_Button_Click keeps them. On Cancel nothing changes.
    ''' </summary>
    Private Sub ColorR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorR.Click
        Dim dr As DialogResult
        search_inn = False

        dr = ColorSelector.ShowDialog()
        If dr = DialogResult.OK Then
            PlotSettings.PlotWidth = ColorSelector.Color.R
            PlotSettings.PlotHeight = ColorSelector.Color.G
            PlotSettings.GridCount = ColorSelector.Color.B
            ' FromArgb with three parts gives an opaque colour; each part comes from a Color, so
            ' it is always in 0 to 255.
            PlotSettings.AxisColor = Drawing.Color.FromArgb(PlotSettings.PlotWidth, PlotSettings.PlotHeight, PlotSettings.GridCount)
            R_r = PlotSettings.PlotWidth
            R_g = PlotSettings.PlotHeight
            R_b = PlotSettings.GridCount
            ColorR.BackColor = PlotSettings.AxisColor

            ' Uses ActiveScanForm as last set; this handler does not re-read the active MDI child.
            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                Dim ParentForm As MainForm = EncoderState.ActiveScanForm

                ParentForm.RightRedLabel.Text = PlotSettings.PlotWidth
                ParentForm.RightGreenLabel.Text = PlotSettings.PlotHeight
                ParentForm.SecondRedLabel.Text = PlotSettings.GridCount
                ParentForm.UppdateMarkerInformation()
                ParentForm.picWattefall.Refresh()
            End If

        End If
    End Sub

    Private Sub chUmar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chUmar.CheckedChanged
        search_inn = False
    End Sub

    Private Sub cmbSizeU_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSizeU.SelectedIndexChanged
        search_inn = False
    End Sub

    Private Sub cmbLineU_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbLineU.SelectedIndexChanged
        search_inn = False
    End Sub

    ''' <summary>
    ''' Same flow as ColorR_Click for the user-marker colour: the parts go to MinX, MaxX and MinY
    ''' and together form GridColor.
    ''' </summary>
    Private Sub ColorU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ColorU.Click
        Dim dr As DialogResult
        search_inn = False

        dr = ColorSelector.ShowDialog()
        If dr = DialogResult.OK Then
            PlotSettings.MinX = ColorSelector.Color.R
            PlotSettings.MaxX = ColorSelector.Color.G
            PlotSettings.MinY = ColorSelector.Color.B
            PlotSettings.GridColor = Drawing.Color.FromArgb(PlotSettings.MinX, PlotSettings.MaxX, PlotSettings.MinY)
            ColorU.BackColor = PlotSettings.GridColor

            If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
                Dim ParentForm As MainForm = EncoderState.ActiveScanForm

                ParentForm.UpperRedLabel.Text = PlotSettings.MinX
                ParentForm.UpperGreenLabel.Text = PlotSettings.MaxX
                ParentForm.UpperBlueLabel.Text = PlotSettings.MinY
                ParentForm.UppdateMarkerInformation()

                ParentForm.picWattefall.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the marker on the trace in ElapsedTicks by writing 0 into its slot. It then lowers
    ''' the counter chosen by type_in_danger and lowers mark_ant by one. The caller must set
    ''' ElapsedTicks and type_in_danger first, which F_Sk does. TickMarks is not changed here.
    ''' </summary>
    Public Sub DeleteMarkers()

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ParentForm As MainForm = EncoderState.ActiveScanForm

            search_inn = False
            ' A Single is four bytes, so FilePut overwrites exactly the marker slot and nothing
            ' past it.
            Dim be_no As Single = 0


            EncoderState.WorkFilePath = ParentForm.lblTempF.Text
            Dim main_pos As Long
            Dim fn_2 As Integer
            ' FreeFile returns a file number not in use, so this open cannot clash with another
            ' open file number.
            fn_2 = FreeFile()


            FileOpen(fn_2, EncoderState.WorkFilePath, OpenMode.Binary)
            ' Each trace record is (SampleCount + 4) * 4 bytes, and its first four bytes hold a Single
            ' marker slot. FilePut positions are 1-based, hence the + 1. With SampleCount = 508 a
            ' record is 2048 bytes, so trace 10 starts at byte 20481. Writing 0 there clears the
            ' marker on the trace in ElapsedTicks.
            main_pos = ((EncoderState.SampleCount + 4) * 4) * (PlotSettings.ElapsedTicks) + 1
            FilePut(fn_2, be_no, main_pos)
            FileClose(fn_2)


            ' Type 0 lowers the system count and type 1 the user count.
            If type_in_danger = 0 Then PlotSettings.CursorTime = PlotSettings.CursorTime - 1
            If type_in_danger = 1 Then PlotSettings.NoSelection = PlotSettings.NoSelection - 1

            ' mark_ant drops by one whatever the value of type_in_danger.
            mark_ant = mark_ant - 1
            ' Show2 turns the key in StatusText into localized text in Value2. Four such pieces
            ' are collected to build the info line.
            StatusMessages.StatusText = "lng_Delete_marker_view"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2

            StatusMessages.StatusText = "Marker"
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_unito"
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_users"
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2

            ' The counters are shown plus one. With CursorTime = 2 and NoSelection = 0, the line
            ' reports 3 system markers and 1 user marker.
            info.Text = StatusMessages.PreviousMessage & " " & mark_ant & StatusMessages.LastMessage & " " & StatusMessages.Code & " " & (PlotSettings.CursorTime + 1) & " " & StatusMessages.Amount & " " & (PlotSettings.NoSelection + 1)

            ParentForm.lblMarkerAm.Text = mark_ant

            ParentForm.REDRAW_B()

            ' Resetting ElapsedTicks and the entry box means a new trace must be chosen before the
            ' next write.
            PlotSettings.ElapsedTicks = 0

            txtSearch.Text = "0"

            ParentForm.picWattefall.Refresh()

            StatusMessages.StatusText = "lng_Marker_manager"
            StatusMessages.Show2()

            ' The total is both counts plus one each. For example, CursorTime = -1 and NoSelection
            ' = 1 gives 0 + 2 = 2 markers.
            My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & " " & (PlotSettings.CursorTime + 1 + PlotSettings.NoSelection + 1)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Passes the marker count and the current entry to the RemoveMarker dialog, which opens
        ' modally.
        My.Forms.RemoveMarker.Label4.Text = mark_ant
        My.Forms.RemoveMarker.txtSearch.Text = txtSearch.Text

        Dim amarr As DialogResult
        amarr = My.Forms.RemoveMarker.ShowDialog()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' AddMarker writes ZoomFactor into the file, so setting it to -AmplitudeMax here makes the
        ' marker stored from this dialog a user marker.
        PlotSettings.ZoomFactor = EncoderState.AmplitudeMax * -1
        click_ref = False
        StatusMessages.StatusText = "Marker"
        StatusMessages.Show2()
        StatusMessages.LastMessage = StatusMessages.Value2

        ' The add dialog receives the current count as a number and as text.
        My.Forms.dlgAddMarker.txtinfo.Text = mark_ant & " " & StatusMessages.Value2
        My.Forms.dlgAddMarker.Label3.Text = mark_ant

        Dim tips As DialogResult
        tips = My.Forms.dlgAddMarker.ShowDialog()
    End Sub

    ''' <summary>
    ''' Rewrites the slot at ElapsedTicks with ZoomFactor and moves one count between NoSelection
    ''' and CursorTime; mark_ant stays the same. The caller must set ZoomFactor and ElapsedTicks
    ''' first. Reord_M returns at once here unless an AddMarker insert is still pending.
    ''' </summary>
    Public Sub ChangeType()
        search_inn = False


        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ParentForm As MainForm = EncoderState.ActiveScanForm


            search_inn = False
            Dim be_no As Single = PlotSettings.ZoomFactor
            EncoderState.WorkFilePath = ParentForm.lblTempF.Text
            Dim main_pos As Long
            Dim fn_2 As Integer
            fn_2 = FreeFile()


            FileOpen(fn_2, EncoderState.WorkFilePath, OpenMode.Binary)
            main_pos = ((EncoderState.SampleCount + 4) * 4) * (PlotSettings.ElapsedTicks) + 1
            ' be_no is ±AmplitudeMax and sets the stored type directly. The counters move the same
            ' way: becoming a system marker takes one from NoSelection and adds one to CursorTime.
            FilePut(fn_2, be_no, main_pos)
            FileClose(fn_2)

            ' Only an exact match with AmplitudeMax counts as becoming a system marker; any other
            ' value is counted as becoming a user marker.
            If PlotSettings.ZoomFactor = EncoderState.AmplitudeMax Then
                PlotSettings.NoSelection = PlotSettings.NoSelection - 1
                PlotSettings.CursorTime = PlotSettings.CursorTime + 1


            Else
                PlotSettings.NoSelection = PlotSettings.NoSelection + 1
                PlotSettings.CursorTime = PlotSettings.CursorTime - 1

            End If

            Reord_M()
            StatusMessages.StatusText = "lng_Delete_marker_view"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2


            StatusMessages.StatusText = "Marker"
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_unito"
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_users"
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2


            info.Text = StatusMessages.PreviousMessage & " " & mark_ant & StatusMessages.LastMessage & " " & StatusMessages.Code & " " & (PlotSettings.CursorTime + 1) & " " & StatusMessages.Amount & " " & (PlotSettings.NoSelection + 1)


            ' The scan form's labels show both counters plus one.
            ParentForm.lblRecMarker.Text = (PlotSettings.CursorTime + 1)
            ParentForm.lblRecMarkerUser.Text = (PlotSettings.NoSelection + 1)

            ParentForm.lblMarkerAm.Text = mark_ant
            ParentForm.UppdateMarkerInformation()
            ParentForm.REDRAW_B()

            PlotSettings.ElapsedTicks = 0

            txtSearch.Text = "0"

            ParentForm.picWattefall.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Writes ZoomFactor into the slot at ElapsedTicks and counts one more user marker and one more
    ''' marker in total. It then records the trace in last_pos, so Reord_M adds it to TickMarks with
    ''' LabelTicks set to 1. The caller must set ZoomFactor and ElapsedTicks first.
    ''' </summary>
    Public Sub AddMarker()
        search_inn = False

        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ParentForm As MainForm = EncoderState.ActiveScanForm

            search_inn = False
            Dim be_no As Single = PlotSettings.ZoomFactor
            EncoderState.WorkFilePath = ParentForm.lblTempF.Text
            Dim main_pos As Long
            Dim fn_2 As Integer
            fn_2 = FreeFile()


            FileOpen(fn_2, EncoderState.WorkFilePath, OpenMode.Binary)
            main_pos = ((EncoderState.SampleCount + 4) * 4) * (PlotSettings.ElapsedTicks) + 1

            FilePut(fn_2, be_no, main_pos)
            FileClose(fn_2)

            PlotSettings.NoSelection = PlotSettings.NoSelection + 1
            ParentForm.lblUserMarkers.Text = (PlotSettings.NoSelection + 1)

            ' mark_ant grows before Reord_M runs, because Reord_M sizes the arrays from mark_ant.
            mark_ant = mark_ant + 1

            last_pos = (PlotSettings.ElapsedTicks)
            ' Sets Precision to 1, the same value SetUp stores when chUmar is checked.
            PlotSettings.Precision = 1

            Reord_M()
            StatusMessages.StatusText = "lng_Delete_marker_view"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2


            StatusMessages.StatusText = "Marker"
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_unito"
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_users"
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2


            info.Text = StatusMessages.PreviousMessage & " " & mark_ant & StatusMessages.LastMessage & " " & StatusMessages.Code & " " & (PlotSettings.CursorTime + 1) & " " & StatusMessages.Amount & " " & (PlotSettings.NoSelection + 1)


            ParentForm.lblRecMarker.Text = (PlotSettings.CursorTime + 1)
            ParentForm.lblRecMarkerUser.Text = (PlotSettings.NoSelection + 1)

            ParentForm.lblMarkerAm.Text = mark_ant
            ParentForm.UppdateMarkerInformation()
            ParentForm.REDRAW_B()

            PlotSettings.ElapsedTicks = 0
            StatusMessages.StatusText = "lng_Marker_manager"
            StatusMessages.Show2()

            My.Forms.MDIParent1.MaxAmount.Text = StatusMessages.Value2 & " " & (PlotSettings.CursorTime + 1 + PlotSettings.NoSelection + 1)
            ' At least one marker now exists, so removal and marker-list mode are enabled again.
            Button5.Enabled = True
            rbsM.Enabled = True
        End If
    End Sub

    Private Sub Reord_M()
        Dim ri_1 As Integer = mark_ant - 1
        ' Only a trace just set by AddMarker is inserted; a type change moves no trace.
        If last_pos < 0 Then Exit Sub

        ' With no marker counted, the index is pinned to 0 and mark_ant to 1 so that
        ' ReDim never gets a negative bound.
        If ri_1 < 0 Then
            ri_1 = 0
            mark_ant = 1
        End If
        ' ReDim Preserve keeps the existing entries and adds the new slot at the end.
        ReDim Preserve PlotSettings.TickMarks(ri_1)
        ReDim Preserve PlotSettings.LabelTicks(ri_1)


        ' The slot written is mark_ant - 1. For example, with mark_ant = 5, TickMarks is resized
        ' to indices 0..4 and slot 4 receives last_pos. The sort keeps trace indices in ascending
        ' order and moves LabelTicks with them. A single element needs no sort.
        PlotSettings.TickMarks(ri_1) = last_pos
        PlotSettings.LabelTicks(ri_1) = 1
        last_pos = -1

        If ri_1 > 0 Then Array.Sort(PlotSettings.TickMarks, PlotSettings.LabelTicks)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Applies the choices, saves them through SaveToINI and closes the dialog.
        SetUp()
        My.Forms.MDIParent1.SaveToINI()
        Me.Close()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Jumps to the trace or marker number in txtSearch. Non-numeric text clears the box and
        ' shows a localized error instead.
        Dim be As String
        be = txtSearch.Text
        If Not IsNumeric(be) Then
            txtSearch.Text = ""
            StatusMessages.StatusText = "Error_Notnumber"
            StatusMessages.Show2()
            Dim sat123 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)

        Else

            F_Sk()
        End If
    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer is disabled first, so ReadMarkers runs only once per load.
        Timer1.Enabled = False
        ReadMarkers()
    End Sub

    ''' <summary>
    ''' Rebuilds the marker lists from the file. For each trace it reads the Single at the start of
    ''' the trace's record and appends the matching entries to TickMarks and LabelTicks. Traces are
    ''' visited from 0 up, so TickMarks ends up in ascending order. Both counters restart at -1 and
    ''' mark_ant at 0.
    ''' </summary>
    Public Sub ReadMarkers()
        PlotSettings.CursorTime = -1
        PlotSettings.NoSelection = -1
        mark_ant = 0


        Dim lIndex As Long
        Dim lByte As Long
        Dim marke As Single
        ' When both values are zero the file is not read; marker-list mode is disabled and
        ' single-trace mode is selected.
        If PlotSettings.LastDrawTicks = 0 And PlotSettings.StartTicks = 0 Then


            StatusMessages.StatusText = "no marker"
            StatusMessages.Show2()
            info.Text = StatusMessages.Value2
            mark_ant = 0
            Button5.Enabled = False
            rbSt.Checked = True
            rbsM.Checked = False
            rbsM.Enabled = False
        Else
            ' The arrays are cut back to one element before they grow again entry by entry.
            ReDim mem(0)
            ReDim mem_2(0)
            ReDim PlotSettings.TickMarks(0)


            Button5.Enabled = True
            rbsM.Enabled = True
            Dim fn_2000 As Integer
            fn_2000 = FreeFile()
            ' Uses the path last stored in EncoderState.WorkFilePath; this method does not set it.
            FileOpen(fn_2000, EncoderState.WorkFilePath, OpenMode.Binary)


            For lIndex = 0 To EncoderState.TotalTraceCount - 1

                ' 1-based byte position of the trace's marker slot. With SampleCount = 508, trace
                ' 3 starts at 3 * 2048 + 1 = 6145.
                lByte = (lIndex * ((EncoderState.SampleCount + 4) * 4)) + 1

                ' The read happens only when the slot and at least one more byte lie inside the
                ' file; records past the end are skipped.
                If lByte + 4 < LOF(fn_2000) Then

                    FileGet(fn_2000, marke, lByte)
                    ' The exact value decides the type. Any value other than ±AmplitudeMax counts as
                    ' no marker, so nothing but these two values may be written to the slot.
                    If marke = EncoderState.AmplitudeMax Then
                        PlotSettings.CursorTime = PlotSettings.CursorTime + 1
                        ' The new entry's index equals the count before the increment, so the
                        ' first marker found goes to index 0.
                        Dim aao As Integer = mark_ant

                        mark_ant = mark_ant + 1
                        ReDim Preserve PlotSettings.TickMarks(aao)
                        PlotSettings.TickMarks(aao) = lIndex
                        ReDim Preserve PlotSettings.LabelTicks(mark_ant)
                        PlotSettings.LabelTicks(aao) = 0

                    End If

                    If marke = EncoderState.AmplitudeMax * -1 Then
                        PlotSettings.NoSelection = PlotSettings.NoSelection + 1
                        ' A user marker is appended in the same way as a system marker, with
                        ' LabelTicks set to 1.
                        Dim atr As Integer = mark_ant
                        mark_ant = mark_ant + 1
                        ReDim Preserve PlotSettings.TickMarks(atr)
                        PlotSettings.TickMarks(atr) = lIndex
                        ReDim Preserve PlotSettings.LabelTicks(atr)
                        PlotSettings.LabelTicks(atr) = 1
                    End If
                End If
            Next

            FileClose(fn_2000)

            StatusMessages.StatusText = "lng_Delete_marker_view"
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2


            StatusMessages.StatusText = "Marker"
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_unito"
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2

            StatusMessages.StatusText = "Marker_users"
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2

            ' Reports the total count and both counters plus one, as DeleteMarkers does.
            info.Text = StatusMessages.PreviousMessage & " " & mark_ant & StatusMessages.LastMessage & " " & StatusMessages.Code & " " & (PlotSettings.CursorTime + 1) & " " & StatusMessages.Amount & " " & (PlotSettings.NoSelection + 1)

            Me.info.Visible = True
        End If
    End Sub

    Private Sub ReadButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ReadMarkers()
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        Dim be As String
        be = txtSearch.Text
        If Not IsNumeric(be) Then
            txtSearch.Text = ""
            StatusMessages.StatusText = "Error_Notnumber"
            StatusMessages.Show2()
            Dim sat123 As MsgBoxResult = MsgBox(StatusMessages.Value2, MsgBoxStyle.OkOnly)

        Else

            ' Previous moves back only while the entry is above 1, so it stops at 1.
            If Val(txtSearch.Text) > 1 Then txtSearch.Text = Val(txtSearch.Text) - 1

            F_Sk()
        End If
    End Sub
    ''' <summary>
    ''' Selects a trace from txtSearch. In marker-list mode the entry is a 1-based position in
    ''' TickMarks, and the type comes from LabelTicks. In single-trace mode the entry is a trace
    ''' index, and the type is read from the trace's slot in the file. On Error GoTo L1 sends any
    ''' runtime error, such as a position past the end of TickMarks, to the end of the method, which
    ''' skips the scrolling.
    ''' </summary>
    Private Sub F_Sk()
        Dim idpk As Single
        On Error GoTo L1
        Dim be As String
        be = txtSearch.Text
        If Not IsNumeric(be) Then
            StatusMessages.StatusText = "Error_Not_Compatibile"
            StatusMessages.Show2()
            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "GPR Soft")
            Exit Sub
        End If


        ' An entry of 0 or below is raised to 1.
        If Val(txtSearch.Text) <= 0 Then txtSearch.Text = 1

        If rbsM.Checked = True Then
            Dim pos_mar As Long = Val(txtSearch.Text) - 1
            PlotSettings.ElapsedTicks = PlotSettings.TickMarks(pos_mar)
            If PlotSettings.LabelTicks(pos_mar) = 0 Then
                Label3.Text = click_ref3
                type_in_danger = 0
            End If
            If PlotSettings.LabelTicks(pos_mar) = 1 Then
                Label3.Text = click_ref0
                type_in_danger = 1
            End If
        Else


            ' Fix drops any fraction, so "12.7" selects trace 12.
            PlotSettings.ElapsedTicks = CLng(Fix(txtSearch.Text))
            Dim main_pos As Long
            Dim fnm As Integer
            fnm = FreeFile()
            FileOpen(fnm, EncoderState.WorkFilePath, OpenMode.Binary)


            main_pos = (PlotSettings.ElapsedTicks * ((EncoderState.SampleCount + 4) * 4)) + 1
            ' Type 2 marks a trace looked up by number that holds no marker.
            ' DeleteMarkers then changes neither counter.
            type_in_danger = 2
            ' If the slot lies beyond the end of the file, Label3 keeps its previous caption and
            ' the type stays 2.
            If main_pos + 4 < FileSystem.LOF(fnm) Then
                FileGet(fnm, idpk, main_pos)
                If idpk = EncoderState.AmplitudeMax Then
                    Label3.Text = click_ref3
                    type_in_danger = 0
                ElseIf idpk = EncoderState.AmplitudeMax * -1 Then
                    Label3.Text = click_ref0
                    type_in_danger = 1
                Else
                    Label3.Text = click_ref5
                End If

            End If
            FileClose(fnm)


            ' An index at or past the trace count is pulled back after the file read. With
            ' TotalTraceCount = 100, an entry of 150 becomes 97.
            If PlotSettings.ElapsedTicks >= EncoderState.TotalTraceCount Then PlotSettings.ElapsedTicks = EncoderState.TotalTraceCount - 3

        End If

        ShowOnBscan()
        ' ActiveScanForm is refreshed only after ShowOnBscan runs, so the scroll uses the form
        ' that was active before.
        EncoderState.ActiveScanForm = My.Forms.MDIParent1.ActiveMdiChild

L1:
    End Sub
    ''' <summary>
    ''' Scrolls the B-scan so the trace in ElapsedTicks sits in the middle of the view.
    ''' lblScansBscan holds the number of traces in view, and the scroll position is ElapsedTicks
    ''' minus half of that. For example, trace 500 with 200 traces in view scrolls to 400. The
    ''' position is then clamped between 1 and the scroll maximum.
    ''' </summary>
    Public Sub ShowOnBscan()
        Dim pk As Single = 0
        If Not TypeOf (EncoderState.ActiveScanForm) Is MainForm Then Exit Sub
        Dim ParentForm As MainForm = EncoderState.ActiveScanForm

        ' When the view holds more traces than the file, there is nothing to scroll, so the form
        ' is only redrawn.
        If CDbl(ParentForm.lblScansBscan.Text) > EncoderState.TotalTraceCount Then
            ParentForm.REDRAW_B()
            ParentForm.picWattefall.Refresh()
            Exit Sub
        End If

        '-------------------------------->
        pk = PlotSettings.ElapsedTicks - CDbl(ParentForm.lblScansBscan.Text) / 2
        '-------------------------------->
        If pk <= 0 Then pk = 1
        If pk >= ParentForm.HorizontalScroll.Maximum Then pk = ParentForm.HorizontalScroll.Maximum
        If pk > ParentForm.HorizontalScroll.Maximum Then pk = ParentForm.HorizontalScroll.Maximum
        If pk < 0 Then pk = 0

        ParentForm.HorizontalScroll.Value = pk
        '<-------------------------------
        ParentForm.ScrollJHS()
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If rbsM.Checked = True Then

            ' In marker-list mode, Next stops at mark_ant, the 1-based position of the last
            ' marker.
            If Val(txtSearch.Text) < mark_ant Then txtSearch.Text = Val(txtSearch.Text) + 1
        Else


            ' Next stops below TotalTraceCount - 1 in single-trace mode.
            If Val(txtSearch.Text) < EncoderState.TotalTraceCount - 1 Then txtSearch.Text = Val(txtSearch.Text) + 1
        End If

        F_Sk()
    End Sub

    Private Sub rbSt_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSt.CheckedChanged
    End Sub

    Private Sub rbsM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbsM.CheckedChanged
    End Sub

    Private Sub rbsM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbsM.Click
        ' Entering marker-list mode resets the entry to 0, which Button7 ignores until a marker is
        ' chosen.
        txtSearch.Text = "0"
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ParentForm As MainForm = EncoderState.ActiveScanForm

            ' Hides the marker display through lblInMarker and closes. Nothing happens unless
            ' ActiveScanForm is a MainForm.
            click_ref = True
            ParentForm.lblInMarker.Text = "0"
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Loads the localized strings used as captions and combo entries. It then replaces the Text of
    ''' each control whose Tag contains "lng_" with the translation of that Tag. click_ref20 and
    ''' click_ref12 come from the same key and so hold the same text, but they sit in different
    ''' combos.
    ''' </summary>
    Private Sub Load_marker_ref()
        StatusMessages.StatusText = "s_Draw"
        StatusMessages.Show2()
        click_ref0 = StatusMessages.Value2

        StatusMessages.StatusText = "lng_be"
        StatusMessages.Show2()
        click_ref3 = StatusMessages.Value2

        StatusMessages.StatusText = "lng_Marker_red"
        StatusMessages.Show2()
        click_ref5 = StatusMessages.Value2

        StatusMessages.StatusText = "m_s_ks"
        StatusMessages.Show2()
        click_ref17 = StatusMessages.Value2

        StatusMessages.StatusText = "m_s_s"
        StatusMessages.Show2()
        click_ref18 = StatusMessages.Value2

        StatusMessages.StatusText = "m_s_m"
        StatusMessages.Show2()
        click_ref19 = StatusMessages.Value2

        StatusMessages.StatusText = "m_s_l"
        StatusMessages.Show2()
        click_ref20 = StatusMessages.Value2

        StatusMessages.StatusText = "m_s_f"
        StatusMessages.Show2()
        click_ref11 = StatusMessages.Value2
        StatusMessages.StatusText = "m_s_l"
        StatusMessages.Show2()
        click_ref12 = StatusMessages.Value2
        StatusMessages.StatusText = "m_s_dot"
        StatusMessages.Show2()
        click_ref13 = StatusMessages.Value2


        Dim tagText As String
        Dim ctl As Control
        'Cycle through all the controls on the form
        For Each ctl In Me.Controls
            ' On Error Resume Next lets a control that raises an error be passed over without
            ' stopping the loop.
            On Error Resume Next
            tagText = ctl.Tag
            If tagText = Nothing Then Continue For
            If tagText = Nothing Or tagText = "" Or Not tagText.Contains("lng_") Then Continue For


            If tagText.Contains("lng_") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If



        Next

        ' The same translation is applied to the controls inside each group box.
        For Each ctl In GroupBox1.Controls
            On Error Resume Next
            tagText = ctl.Tag
            If tagText = Nothing Then Continue For
            If tagText = Nothing Or tagText = "" Or Not tagText.Contains("lng_") Then Continue For

            If tagText.Contains("lng_") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If

        Next

        For Each ctl In GroupBox2.Controls
            On Error Resume Next
            tagText = ctl.Tag
            If tagText = Nothing Then Continue For
            If tagText = Nothing Or tagText = "" Or Not tagText.Contains("lng_") Then Continue For

            If tagText.Contains("lng_") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If

        Next

        For Each ctl In GroupBox3.Controls
            On Error Resume Next
            tagText = ctl.Tag
            If tagText = Nothing Then Continue For
            If tagText = Nothing Or tagText = "" Or Not tagText.Contains("lng_") Then Continue For

            If tagText.Contains("lng_") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If

        Next

        For Each ctl In GroupBox4.Controls
            On Error Resume Next
            tagText = ctl.Tag
            If tagText = Nothing Then Continue For
            If tagText = Nothing Or tagText = "" Or Not tagText.Contains("lng_") Then Continue For

            If tagText.Contains("lng_") Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If

        Next

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Stores the checkbox state in IsZoomed and repaints the active scan form's picture box if
        ' it is a MainForm.
        If CheckBox1.Checked = True Then PlotSettings.IsZoomed = True Else PlotSettings.IsZoomed = False
        If TypeOf (EncoderState.ActiveScanForm) Is MainForm Then
            Dim ParentForm As MainForm = EncoderState.ActiveScanForm
            ParentForm.picWattefall.Refresh()
        End If
    End Sub

End Class
End Namespace
