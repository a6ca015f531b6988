' Shows details of the scan file open in the active MainForm and lets the user edit a depth factor
' and the file's comment text. On load, values are copied from the MainForm's labels into the
' shared EncoderState, BinaryDataLoader and SampleFileConverter fields, and a frequency string is
' built. ShowGeneral then uses the EncoderState flags to pick the Show routines that fill
' ListBox1. Every user-facing label goes through the same three steps: set
' StatusMessages.StatusText, call Show2, then read Value2. OK validates the depth, stores it in
' Factor08, checks the free-sample limits and pushes the result back to the MainForm through
' CalculateValues, unless ItChanged was set on load.
Imports System.ComponentModel
Imports System.Globalization.CultureInfo
Imports App

Namespace PelmeLin
Public Class FileAbout
    ''' <summary>
    ''' Frequency text built in Load from Precision01, with a Hz, kHz or MHz unit; ShowGprFile2 and
    ''' ShowGprFile6 list it under "Frequency".
    ''' </summary>
    Private output As String
    ''' <summary>
    ''' Holds Factor08 as it was when ShowGeneral put it into DepthTextBox.
    ''' </summary>
    Private TempDz0 As Single
    ''' <summary>
    ''' Set to False after ShowGeneral in Load, then to True if the opened file has the ReadOnly
    ''' attribute. While True, OK skips the sample-space checks and CalculateValues and simply
    ''' closes with OK.
    ''' </summary>
    Private ItChanged As Boolean
    ''' <summary>
    ''' Trimmed comment text captured in Load; ShowGeneral writes it back into TextBox1 after
    ''' ShowGprFile1, and SaveGprFile refreshes it from TextBox1.
    ''' </summary>
    Private TempNewCom As String
    Private tempAmplPlot As Integer

    ''' <summary>
    ''' Walks the form's direct child controls (Me.Controls does not include controls nested in
    ''' containers). Each control whose Tag contains "?" gets its Tag localized through
    ''' StatusMessages, and the result replaces the control's Text.
    ''' </summary>
    Private Sub SetZorder()
        Dim buf As String
        For Each ctl As System.Windows.Forms.Control In Me.Controls
            ' Any error on one control moves on to the next statement, so one bad Tag does not
            ' stop the rest from being localized.
            On Error Resume Next
            buf = ctl.Tag
            ' In VB a String compared with Nothing is also equal when it is empty, so this test
            ' already skips both unset and empty tags.
            If buf = Nothing Then GoTo skip
            If ((buf = Nothing) Or (buf = "") Or Not buf.Contains("?")) Then GoTo skip
            If buf.Contains("?") Then
                ' The whole Tag, "?" included, is passed as the lookup text.
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
skip:
        Next

    End Sub

    ''' <summary>
    ''' Accepts only numeric text whose value is at least 1. For example, "12abc" fails IsNumeric
    ''' and "0.5" fails the second test. Both failures show the localized "Wrong value" and leave
    ''' the dialog open.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' An error in any later step, including one raised inside CalculateValues, resumes at the
        ' following statement, so the dialog still reaches the OK close.
        On Error Resume Next

        Dim NUM As String

        NUM = DepthTextBox.Text

        If Not IsNumeric(NUM) Then
            StatusMessages.StatusText = "Wrong value"
            StatusMessages.Show2()

            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "PelmeLin")
            Exit Sub
        End If


        ' IsNumeric has already passed, so Val reads the whole text as the number here.
        If Val(DepthTextBox.Text) < 1 Then
            StatusMessages.StatusText = "Wrong value"
            StatusMessages.Show2()

            MsgBox(StatusMessages.Value2, MsgBoxStyle.Critical, "PelmeLin")
            Exit Sub
        End If
        ' Factor08 is assigned before the free-space checks, so the new depth stays in
        ' EncoderState even when a check below exits without closing.
        EncoderState.Factor08 = DepthTextBox.Text


        ' When the file was found read-only in Load, ItChanged is True and the dialog closes with
        ' OK without the checks or CalculateValues.
        If ItChanged = False Then

            If EncoderState.Flag07 = True Then
                ' For Flag07 files, a TextLength of 250 or more blocks closing. The message is
                ' built from two localized parts with " 250 " between them.
                If SampleFileConverter.TextLength >= 250 Then
                    StatusMessages.StatusText = "Can't delete samples. Only"
                    StatusMessages.Show2()
                    StatusMessages.PreviousMessage = StatusMessages.Value2

                    StatusMessages.StatusText = "samples left"
                    StatusMessages.Show2()
                    StatusMessages.LastMessage = StatusMessages.Value2

                    MsgBox(StatusMessages.PreviousMessage & " 250 " & StatusMessages.LastMessage)
                    Exit Sub
                End If
            End If
            If EncoderState.Flag09 = True Then
                ' y is the space left below 1024 after TextFlag. For example, TextFlag 900 gives y
                ' = 124, and a TextLength of 124 brings the sum to 1024, so the check blocks and
                ' the message shows 124.
                Dim y As Short   'to calculate free space
                y = 1024 - SampleFileConverter.TextFlag
                If (SampleFileConverter.TextLength + SampleFileConverter.TextFlag) >= 1024 Then
                    StatusMessages.StatusText = "Can't delete samples. Only"
                    StatusMessages.Show2()
                    StatusMessages.PreviousMessage = StatusMessages.Value2

                    StatusMessages.StatusText = "samples left"
                    StatusMessages.Show2()
                    StatusMessages.LastMessage = StatusMessages.Value2

                    MsgBox(StatusMessages.PreviousMessage & " " & y & " " & StatusMessages.LastMessage)
                    Exit Sub
                End If
            End If

            ' Pushes the accepted Factor08 and comment text back to the active MainForm.
            Call CalculateValues()
        End If

        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub


    ''' <summary>
    ''' Closes with Cancel; the EncoderState and loader fields that Load already overwrote from the
    ''' MainForm labels keep those values.
    ''' </summary>
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the dialog from the active scan form and shared state. Title, file name, folder and
    ''' size come first, then the frequency text, then the per-format list through ShowGeneral, then
    ''' the read-only check.
    ''' </summary>
    Private Sub FileAbout_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim frm As MainForm

        Me.Visible = False
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Localizes the tagged controls before the code below sets its own texts.
        Call SetZorder()

        StatusMessages.StatusText = "Info"
        StatusMessages.Show2()

        ' Makes en-US the default culture for the application's threads.
        Dim enCulture As New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = enCulture

        Me.Text = StatusMessages.Value2

        ' Everything below needs ActiveScanForm to be a MainForm. Otherwise the labels and the list stay
        ' empty and ShowGeneral is not called.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            frm = CType(EncoderState.ActiveScanForm, MainForm)

            ' File name and parent folder are both split from the same OpenedFilePath.
            lblFN.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
            lblFD.Text = My.Computer.FileSystem.GetParentPath(EncoderState.OpenedFilePath)

            StatusMessages.StatusText = "Kb"
            StatusMessages.Show2()
            ' The size comes from the MainForm's lblTempSize text; CLng needs that text to be
            ' numeric.
            EncoderState.LoadedFileLength = CLng(frm.lblTempSize.Text)

            lblFS.Text = EncoderState.LoadedFileLength & " " & StatusMessages.Value2

            ' Day, month, hour and minute are copied as text; the year is converted to Short for
            ' CreationYear.
            EncoderState.RecordedDay = frm.lblDay.Text
            EncoderState.RecordedMonth = frm.lblMonth.Text
            EncoderState.CreationYear = CShort(frm.lblYear.Text)
            EncoderState.RecordedHour = frm.lblHour.Text
            EncoderState.RecordedMinute = frm.lblMin.Text

            lblCreated.Text = EncoderState.RecordedDay & " " & EncoderState.RecordedMonth & " " & EncoderState.CreationYear

            ' TextLength is reset to 0 here, before OK reads it in the free-space checks.
            SampleFileConverter.TextLength = 0

            Dim mydelay As Single

            ' Precision01 is taken as a frequency in Hz.
            Dim DC As Double
            DC = EncoderState.Precision01

            StatusMessages.StatusText = ")"
            StatusMessages.Show2()
            output = Format(DC, "#0.0") + " Hz"

            ' The thresholds are tested in order and each overwrites output. For example, 2500000
            ' first becomes "2500000.0 Hz", then "2500.0 kHz", and finally "2.5 MHz".
            If DC >= 1000 Then
                mydelay = DC * 0.001
                output = Format(mydelay, "#0.0") + " kHz"
            End If

            If DC >= 1000000 Then
                mydelay = DC * 0.000001
                output = Format(mydelay, "#0.0") + " MHz"
            End If

            ListBox1.Items.Clear()

            TextBox1.Text = ""
            ' The MainForm comment is trimmed before display; TempNewCom below stores this trimmed
            ' form.
            TextBox1.Text = Trim(frm.txtText.Text)

            ' These label texts are converted implicitly into the shared fields. The Factor08 read
            ' here is the value ShowGeneral puts into DepthTextBox.
            BinaryDataLoader.RecordCount2 = frm.lblMarkerAm.Text
            EncoderState.TotalTraceCount = frm.lblAmScans.Text
            SampleFileConverter.LowerBound = frm.lblMetrMark.Text
            EncoderState.SampleBitDepth = frm.lblBits.Text
            EncoderState.Factor08 = frm.lblDconst.Text

            ' For Flag15 files, the created text comes from lblCretedU instead of the day, month
            ' and year.
            If EncoderState.Flag15 = True Then lblCreated.Text = frm.lblCretedU.Text
            ' Saved before ShowGeneral so the comment can be put back into TextBox1 after
            ' ShowGprFile1 runs for Flag07 files.
            TempNewCom = TextBox1.Text


            Call ShowGeneral()
            ' Reset after the list is filled, so only the read-only test below can leave it True.
            ItChanged = False

            Dim att1 As System.IO.FileAttributes
            ' GetAttributes throws if OpenedFilePath does not name an existing file, and Load has no
            ' handler.
            att1 = System.IO.File.GetAttributes(EncoderState.OpenedFilePath)
            ' Tests the ReadOnly bit by itself, so a file marked ReadOnly and Archive also matches
            ' and turns off OK's processing.
            If (att1 And System.IO.FileAttributes.ReadOnly) = System.IO.FileAttributes.ReadOnly Then
                StatusMessages.StatusText = "File is ReadOnly"
                StatusMessages.Show2()

                ItChanged = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Format "##0" rounds to a whole number, for example 12.6 shows as "13". Each flag is tested
    ''' on its own in this fixed order, so several routines can run. ShowGprFile, ShowGprFile1,
    ''' ShowGprFile2, ShowGprFile3 and ShowREVFile clear ListBox1 first, so among those the last to
    ''' run decides the list. ShowGprFile4, 5 and 6 append to it instead.
    ''' </summary>
    Private Sub ShowGeneral()

        DepthTextBox.Text = Format(EncoderState.Factor08, "##0")
        TempDz0 = EncoderState.Factor08

        If EncoderState.Flag09 = True Then Call ShowGprFile2()
        If EncoderState.Flag13 = True Then Call ShowGprFile5()
        If EncoderState.Flag10 = True Then Call ShowGprFile4()
        If EncoderState.Flag11 = True Then Call ShowGprFile6()
        If EncoderState.Flag07 = True Then
            Call ShowGprFile1()
            ' Puts back the comment saved in Load after ShowGprFile1 has finished.
            TextBox1.Text = TempNewCom
        End If
        ' Flag08 and Flag16 both lead to the same listing.
        If EncoderState.Flag08 = True Then Call ShowGprFile()
        If EncoderState.Flag14 = True Then Call ShowGprFile3()
        If EncoderState.Flag15 = True Then Call ShowREVFile()
        If EncoderState.Flag16 = True Then Call ShowGprFile()

    End Sub

    ''' <summary>
    ''' Replaces the list with sample size, record length, scan count, horizontal scale and, when
    ''' ScansPerMeter allows it, a system voltage. Label8 also gets the scan count.
    ''' </summary>
    Private Sub ShowGprFile()

        ListBox1.Items.Clear()

        StatusMessages.StatusText = "Sample size, bytes"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & ": " & CStr(EncoderState.SampleBitDepth))

        StatusMessages.StatusText = "Record lenght, mks"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.SampleCount))

        StatusMessages.StatusText = "Amount of scans"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount))
        Label8.Text = StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

        StatusMessages.StatusText = "Horizontal scale, metr"
        StatusMessages.Show2()
        ' "#0.00" keeps two decimals, for example 3.456 becomes "3.46".
        ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(EncoderState.TimeRangeNs, "#0.00") & " m")

        ' Together the two tests mean ScansPerMeter must exceed 1; at 1 or below, "No data" is listed
        ' instead.
        If EncoderState.ScansPerMeter > 0 And EncoderState.ScansPerMeter > 1 Then
            StatusMessages.StatusText = "System voltage (V)"
            StatusMessages.Show2()
            ' The "/" operator converts both Longs to Double, so a zero in Long15 or Long16 gives
            ' Infinity, 0 or NaN instead of an exception. For example, ScansPerMeter 24, Long16 4 and
            ' Long15 2 give 12.
            Dim SystemVoltage As Single = EncoderState.ScansPerMeter / (EncoderState.Long16 / EncoderState.Long15)
            ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(SystemVoltage, "#0.0#"))
        Else
            ListBox1.Items.Add("No data")
        End If

        ' CStr shows Factor08 unrounded, for example 12.5 as "12.5", and replaces the "##0" text
        ' that ShowGeneral set.
        DepthTextBox.Visible = True
        DepthTextBox.Text = CStr(EncoderState.Factor08)

    End Sub

    ''' <summary>
    ''' Reloads many values from the MainForm labels into the shared fields, then lists hardware,
    ''' software, model, timing and processing details. The lblMode value selects the mode-specific
    ''' lines.
    ''' </summary>
    Private Sub ShowGprFile1()

        ' A failed conversion, for example from an empty label, skips only that statement, so the
        ' list can end up partly filled.
        On Error Resume Next

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim y As Byte
            Dim SoftRev As String
            Dim frm As MainForm
            frm = CType(EncoderState.ActiveScanForm, MainForm)

            ' These assignments overwrite the values Load copied, using implicit text conversions.
            BinaryDataLoader.RecordCount2 = frm.lblMarkerAm.Text
            EncoderState.TotalTraceCount = frm.lblAmScans.Text
            EncoderState.SampleCount = frm.lblSampl.Text
            EncoderState.TimeRangeNs = frm.lblRange.Text
            EncoderState.Factor14 = frm.lblPos.Text
            EncoderState.ScansPerMeter = frm.lblScMet.Text
            EncoderState.Long07 = frm.lblScanSec.Text
            BinaryDataLoader.Speed = frm.lblGStart.Text
            BinaryDataLoader.DriftRate = frm.lblGEnd.Text
            BinaryDataLoader.Stride = frm.lblBackGr.Text
            BinaryDataLoader.RecordCount2 = frm.lblMarkerAm.Text
            BinaryDataLoader.FileKind = frm.lblMulty.Text
            BinaryDataLoader.WaveformName = frm.lblSystemU.Text
            BinaryDataLoader.RecordType = frm.lblStack.Text
            BinaryDataLoader.DisplayMode = frm.lblAmountP.Text
            Dim BAS_ID As String = frm.lblBAS_ID.Text
            Dim model As String = frm.lblBAS_Model.Text
            Dim BitsPt As Object = frm.lblBits.Text

            ListBox1.Items.Clear()
            ListBox1.Visible = True
            Label6.Visible = True
            Label7.Visible = False
            DepthTextBox.Visible = True

            ' Mode byte y selects the extra lines for modes 0, 10, 20 and 30; any other value adds
            ' no mode lines.
            y = CType(frm.lblMode.Text, Byte)

            Me.Height = 450

            Dim marker As String = Nothing
            Dim buf As Char
            Dim cnt1 As Int16

            Dim tt As String = ""

            Dim cntzero As Short = 0

            Dim tempfreq As Short
            Dim SystemVoltage As Single

            ' Rebuilds the created text from Text19: characters up to the third dot are kept, and
            ' the third and each later dot become ":". For example, "a.b.c.d.e" gives "a.b.c:d:e".
            If BinaryDataLoader.FileKind = 0 Then
                For cnt1 = 0 To EncoderState.Text19.Length - 1
                    buf = EncoderState.Text19.Substring(cnt1, 1)
                    If (CStr(buf) = ".") Then
                        cntzero = cntzero + 1
                        If cntzero >= 3 Then
                            tt = tt & ":"
                        End If
                    End If

                    If cntzero < 3 Then
                        tt = tt & buf
                    End If


                    If cntzero >= 3 Then
                        If (CStr(buf) <> ".") Then
                            tt = tt & buf
                        End If
                    End If
                Next
            End If

            ' FileKind 1 builds the text from the stored parts as "day.month.year, hour:minute".
            If BinaryDataLoader.FileKind = 1 Then

                tt = EncoderState.RecordedDay & "." & EncoderState.RecordedMonth & "." & CStr(EncoderState.CreationYear) + ", " + EncoderState.RecordedHour + ":" + EncoderState.RecordedMinute

            End If


            ' Read into a Short and later listed as the horizontal gain in dB.
            tempfreq = frm.HorizontalGridLabel.Text
            lblCreated.Text = tt
            lblCreated.Visible = True
            Label3.Visible = True

            TextBox1.Visible = True
            Label8.Visible = True

            EncoderState.ByteCode01 = CType(frm.lblSystem.Text, Byte)
            If frm.ReverseNameLabel.Text <> "" Then
                ListBox1.Items.Add("Hardware revision: " + frm.ReverseNameLabel.Text)
            End If

            SoftRev = 0.0

            If frm.lblSoftR.Text <> "" Then
                ListBox1.Items.Add("Software revision: " + frm.lblSoftR.Text)
                SoftRev = CSng(frm.lblSoftR.Text)
            End If


            ' Model, BAS ID and firmware lines are left out when the value is exactly "Granite".
            If model <> "Granite" Then ListBox1.Items.Add("Model: " + model)

            If BAS_ID <> "Granite" Then ListBox1.Items.Add("BAS ID: " + BAS_ID)

            ' Only the first 11 characters of Title are shown. A Title shorter than that makes
            ' Substring throw, and under On Error Resume Next the firmware line is then not added.
            If BinaryDataLoader.Title <> "Granite" Then ListBox1.Items.Add("Firmware: " + BinaryDataLoader.Title.Substring(0, 11))


            ' The PRF line is added only when the software revision read from lblSoftR is 5.9 or
            ' higher.
            If SoftRev >= 5.9 Then ListBox1.Items.Add("PRF: " + frm.lblPRF.Text + " (PRF)")

            If frm.lblSerialN.Text <> "" Then
                With frm.lblSerialN.Text
                    ' The serial number is listed only when it contains a "-".
                    If .Contains("-") Then ListBox1.Items.Add("Serial number: " + frm.lblSerialN.Text)
                End With
            End If

            StatusMessages.StatusText = "Record lenght, mks"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.SampleCount))

            StatusMessages.StatusText = "Sample size, bytes"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & ": " & BitsPt)

            StatusMessages.StatusText = "Horizontal scale, metr"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " = " & Format(EncoderState.TimeRangeNs, "#0.00") & " m")

            StatusMessages.StatusText = "Scans"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount))

            StatusMessages.StatusText = "Scanns per second"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.Factor14))

            ' Computed once and shared by modes 0, 20 and 30; only mode 0 checks ScansPerMeter
            ' before listing it.
            SystemVoltage = EncoderState.ScansPerMeter / (EncoderState.Long16 / EncoderState.Long15)

            ' In mode 0, voltage and Meter_S are each listed only when their source value is
            ' nonzero. Mode 10 always lists Meter_S. Mode 20 lists the voltage plus an encoder
            ' line when lblEnkT is 10 or 1. Mode 30 lists only the voltage.
            If y = 0 Then
                If EncoderState.ScansPerMeter <> 0 Then
                    StatusMessages.StatusText = "System voltage (V)"
                    StatusMessages.Show2()
                    ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(SystemVoltage, "#.##0"))
                End If
                If EncoderState.Long07 <> 0 Then
                    StatusMessages.StatusText = "Meter_S"
                    StatusMessages.Show2()
                    ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.Long07))
                End If
            End If

            If y = 10 Then
                ListBox1.Items.Add("Mode: 10")
                StatusMessages.StatusText = "Meter_S"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.Long07))
            End If

            If y = 20 Then
                ListBox1.Items.Add("Mode: 20")
                StatusMessages.StatusText = "System voltage (V)"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(SystemVoltage, "#.##0"))
                If CDbl(frm.lblEnkT.Text) = 10 Then
                    ListBox1.Items.Add("Encoder: 10")
                End If
                If CDbl(frm.lblEnkT.Text) = 1 Then
                    ListBox1.Items.Add("Encoder: 1")
                End If
            End If

            If y = 30 Then
                ListBox1.Items.Add("Mode: 30")
                StatusMessages.StatusText = "System voltage (V)"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(SystemVoltage, "#.##0"))
            End If

            StatusMessages.StatusText = "Current marker amplitude"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(BinaryDataLoader.RecordCount2))

            StatusMessages.StatusText = "Scans"
            StatusMessages.Show2()
            Label8.Text = StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

            DepthTextBox.Text = Format(EncoderState.Factor08, "##0")

            ListBox1.Items.Add("Horizontal gain: " & CStr(tempfreq) & " dB")

            ' With both gain values at zero, a single "No processing" line is shown. Otherwise the
            ' list gets stacking, background removal, each nonzero gain, the level count and one
            ' "Page" line per level.
            If EncoderState.Long11 = 0 And EncoderState.Long10 = 0 Then
                StatusMessages.StatusText = "No processing"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2)
            Else
                StatusMessages.StatusText = "Stacking"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(BinaryDataLoader.RecordType))

                StatusMessages.StatusText = "BackGround removal"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(BinaryDataLoader.Stride))

                If EncoderState.Long11 <> 0 Then
                    ListBox1.Items.Add("Global gain start (dB): " & CStr(EncoderState.Long11))
                End If
                If EncoderState.Long10 <> 0 Then
                    ListBox1.Items.Add("Global gain end (dB): " & CStr(EncoderState.Long10))
                End If

                StatusMessages.StatusText = "Amount of the stacing levels"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(BinaryDataLoader.DisplayMode))

                StatusMessages.StatusText = "Page"
                StatusMessages.Show2()
                ' One line per level, from TraceValues(1) through TraceValues(DisplayMode); for
                ' example, DisplayMode 3 gives three lines. A count of 0 gives none.
                For cnt1 = 1 To BinaryDataLoader.DisplayMode
                    ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(cnt1) & ") " & CStr(SampleFileConverter.TraceValues(cnt1)))
                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Replaces the list with the Flag09 details: record length, sample size, horizontal scale
    ''' (listed in two formats), voltage, scans per meter, frequency, scan count and step, plus the
    ''' trace meters and scales unless Flag29 is set.
    ''' </summary>
    Private Sub ShowGprFile2()

        On Error Resume Next

        ListBox1.Items.Clear()

        ListBox1.Visible = True
        Label6.Visible = True
        Label7.Visible = False

        DepthTextBox.Visible = True

        Me.Height = 450

        lblCreated.Visible = True
        Label3.Visible = True

        TextBox1.Visible = True
        Label8.Visible = True


        StatusMessages.StatusText = "Record lenght, mks"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                            CStr(EncoderState.SampleCount))

        StatusMessages.StatusText = "Sample size, bytes"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & ": " & _
                            CStr(EncoderState.SampleBitDepth))

        StatusMessages.StatusText = "Horizontal scale, metr"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " = " & _
                            Format(EncoderState.TimeRangeNs, "#0.00") & " m")

        StatusMessages.StatusText = "Scans"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                            CStr(EncoderState.TotalTraceCount))

        Dim i As Short
        Dim SystemVoltage As Single

        ' Computed and listed here without a ScansPerMeter check.
        SystemVoltage = EncoderState.ScansPerMeter / (EncoderState.Long16 / EncoderState.Long15)

        StatusMessages.StatusText = "System voltage (V)"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                            Format(SystemVoltage, "#0.0#"))

        ' Scans per meter is 1/LowerBound truncated toward zero; for example, 0.03 gives 33.33,
        ' shown as 33. The > 0 test keeps a zero from being divided.
        If SampleFileConverter.LowerBound > 0 Then
            StatusMessages.StatusText = "Scanns per metr"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " - " & _
                                CStr(Fix(1 / SampleFileConverter.LowerBound)))
        End If

        StatusMessages.StatusText = "Horizontal scale, metr"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                            Format(EncoderState.TimeRangeNs, "#0.00") & " m")

        StatusMessages.StatusText = "Frequency"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & output)

        StatusMessages.StatusText = "Amount of scans"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                            CStr(EncoderState.TotalTraceCount))
        Label8.Text = _
            StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

        StatusMessages.StatusText = "Step"
        StatusMessages.Show2()
        ' "#0.0##" shows one to three decimals, for example 0.05 as "0.05" and 2 as "2.0".
        ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                            Format(EncoderState.Factor14, "#0.0##") & " m")

        ' Builds ";value m" pieces from TraceValues(1..TraceCount); for example, 0.5 and 1 give
        ' ";0.5m;1m". The string stays in txtRG after it is listed.
        If Not EncoderState.Flag29 Then
            If SampleFileConverter.TraceCount >= 1 Then
                txtRG.Text = ""
                For i = 1 To SampleFileConverter.TraceCount
                    txtRG.Text = txtRG.Text & ";" & CStr(SampleFileConverter.TraceValues(i)) & "m"
                Next
                StatusMessages.StatusText = "Meter"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & txtRG.Text)
            End If

            StatusMessages.StatusText = "Scales"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.Factor11))
        End If

    End Sub
    ''' <summary>
    ''' Reloads timing values from the MainForm with explicit conversions and then replaces the
    ''' list. Any conversion that throws is skipped by On Error Resume Next, and the field keeps its
    ''' earlier value.
    ''' </summary>
    Private Sub ShowGprFile3()
        On Error Resume Next

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm
            frm = CType(EncoderState.ActiveScanForm, MainForm)

            EncoderState.TotalTraceCount = CInt(frm.lblAmScans.Text)
            EncoderState.SampleCount = CLng(frm.lblSampl.Text)
            EncoderState.TimeRangeNs = CSng(frm.lblRange.Text)
            EncoderState.Factor14 = CSng(frm.lblPos.Text)
            EncoderState.ScansPerMeter = CSng(frm.lblScMet.Text)
            EncoderState.Long07 = CLng(frm.lblScanSec.Text)

            ListBox1.Items.Clear()


            ListBox1.Visible = True
            Label6.Visible = True
            Label7.Visible = False

            DepthTextBox.Visible = True

            Me.Height = 450

            ' Flag14 files hide the created date and its caption.
            lblCreated.Visible = False
            Label3.Visible = False

            TextBox1.Visible = True
            Label8.Visible = True

            StatusMessages.StatusText = "Record lenght, mks"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                CStr(EncoderState.SampleCount))

            StatusMessages.StatusText = "Horizontal scale, metr"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                Format(EncoderState.TimeRangeNs, "#0.00") & " m")

            StatusMessages.StatusText = "Amount of scans"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                CStr(EncoderState.TotalTraceCount))
            Label8.Text = _
                StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

            Dim SystemVoltage As Single

            SystemVoltage = EncoderState.ScansPerMeter / (EncoderState.Long16 / EncoderState.Long15)
            If EncoderState.ScansPerMeter <> 0 Then
                StatusMessages.StatusText = "System voltage (V)"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                    Format(SystemVoltage, "#0.0#"))
            End If
            If EncoderState.Long07 <> 0 Then
                StatusMessages.StatusText = "Meter_S"
                StatusMessages.Show2()
                ' Uses "+" with no space, so the Long07 digits follow the localized caption
                ' directly.
                ListBox1.Items.Add( _
                                    StatusMessages.Value2 + _
                                    CStr(EncoderState.Long07))
            End If

            ' Rounds the depth to a whole number again for display.
            DepthTextBox.Text = Format(EncoderState.Factor08, "##0")

        End If
    End Sub
    ''' <summary>
    ''' Appends to the list without clearing it first. In language 0 it lists every line of the
    ''' calibration data file; otherwise it lists three localized lines. Label8 always ends with the
    ''' scan count.
    ''' </summary>
    Private Sub ShowGprFile4()

        On Error Resume Next

        lblCreated.Visible = False
        Label3.Visible = False
        Label8.Visible = False

        Label8.Visible = True

        TextBox1.Visible = True
        Label6.Visible = True
        DepthTextBox.Visible = True

        Label7.Visible = False

        Me.Height = 450

        Dim reader As System.IO.StreamReader
        ' If the constructor throws, for example because the file is missing, Resume Next leaves
        ' reader as Nothing, and the loop guard below ends the loop at once.
        reader = New System.IO.StreamReader(CalibrationData._dataFilePath)
        Dim buf1 As String = ""
        Dim buf2 As String = ""

        ' The file is opened whatever the language, but it is read only in language 0.
        If StatusMessages.LanguageIndex = 0 Then
            Do While reader IsNot Nothing AndAlso reader.Peek <> -1 'Works but may not be the best solution
                buf2 = reader.ReadLine()
                ListBox1.Items.Add(buf2)
            Loop
        Else
            StatusMessages.StatusText = "Record lenght, mks"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                CStr(EncoderState.SampleCount))

            StatusMessages.StatusText = "Horizontal scale, metr"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                Format(EncoderState.TimeRangeNs, "#0.00") & " m")

            StatusMessages.StatusText = "Amount of scans"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & _
                                CStr(EncoderState.TotalTraceCount))
            Label8.Text = _
                StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)
        End If
        reader.Close()

        StatusMessages.StatusText = "Amount of scans"
        StatusMessages.Show2()
        Label8.Text = _
        StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

    End Sub
    ''' <summary>
    ''' Appends to the list. With no parameter file, it lists three localized lines, with the record
    ''' length taken from BinaryConverter.ColumnCount. Otherwise it lists the file's lines.
    ''' </summary>
    Private Sub ShowGprFile5()

        On Error Resume Next

        lblCreated.Visible = False
        Label3.Visible = False
        Label8.Visible = False
        TextBox1.Visible = True
        Label7.Visible = False
        Me.Height = 450

        If Not BinaryConverter.FileExists Then
            StatusMessages.StatusText = "Record lenght, mks"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(BinaryConverter.ColumnCount))

            StatusMessages.StatusText = "Horizontal scale, metr"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(EncoderState.TimeRangeNs, "#0.00") & " m")

            StatusMessages.StatusText = "Amount of scans"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount))
            Label8.Text = StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)
        End If

        If BinaryConverter.FileExists Then
            Dim line As String
            Dim reader As New System.IO.StreamReader(BinaryConverter.ParameterFilePath)
            Do While reader IsNot Nothing AndAlso reader.Peek <> -1
                line = reader.ReadLine()
                ' Because an empty String equals Nothing in VB, blank lines in the parameter file
                ' are skipped.
                If line <> Nothing Then
                    ListBox1.Items.Add(line)
                End If
            Loop
            reader.Close()
        End If

    End Sub
    ''' <summary>
    ''' Appends spectrum-file details to the list: the SampleRate as record length, the frequency
    ''' text, the scan count and the voltage. ScansPerMeter is re-read from the MainForm label
    ''' first.
    ''' </summary>
    Private Sub ShowGprFile6()

        On Error Resume Next

        lblCreated.Visible = False
        Label3.Visible = False
        Label8.Visible = False
        Label8.Visible = True
        TextBox1.Visible = True
        Label7.Visible = False
        Label6.Visible = True
        DepthTextBox.Visible = True

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm
            frm = CType(EncoderState.ActiveScanForm, MainForm)

            StatusMessages.StatusText = "Record lenght, mks"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(SpectrumFileReader.SampleRate))

            StatusMessages.StatusText = "Frequency"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & output)

            StatusMessages.StatusText = "Amount of scans"
            StatusMessages.Show2()
            ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount))
            Label8.Text = StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

            EncoderState.ScansPerMeter = frm.lblScMet.Text

            Dim SystemVoltage As Single
            SystemVoltage = EncoderState.ScansPerMeter / (EncoderState.Long16 / EncoderState.Long15)
            If EncoderState.ScansPerMeter <> 0 Then
                StatusMessages.StatusText = "System voltage (V)"
                StatusMessages.Show2()
                ' Fix truncates toward zero, so 12.9 is listed as "12".
                ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(Fix(SystemVoltage)))
            End If

            ' Both branches list the horizontal scale with three decimals; Flag17 adds the
            ' localized "Range auto" line after it.
            If EncoderState.Flag17 Then
                StatusMessages.StatusText = "Horizontal scale, metr"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(EncoderState.TimeRangeNs, "#0.000") & " m")

                StatusMessages.StatusText = "Range auto"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2)
            Else
                StatusMessages.StatusText = "Horizontal scale, metr"
                StatusMessages.Show2()
                ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(EncoderState.TimeRangeNs, "#0.000") & " m")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Used for Flag15 files. It produces the same list lines, Label8 text and DepthTextBox text as
    ''' ShowGprFile, including the rule that the voltage needs ScansPerMeter above 1.
    ''' </summary>
    Private Sub ShowREVFile()

        ListBox1.Items.Clear()

        StatusMessages.StatusText = "Sample size, bytes"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & ": " & CStr(EncoderState.SampleBitDepth))

        StatusMessages.StatusText = "Record lenght, mks"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.SampleCount))

        StatusMessages.StatusText = "Amount of scans"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount))
        Label8.Text = StatusMessages.Value2 & " " & CStr(EncoderState.TotalTraceCount)

        StatusMessages.StatusText = "Horizontal scale, metr"
        StatusMessages.Show2()
        ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(EncoderState.TimeRangeNs, "#0.00") & " m")

        If EncoderState.ScansPerMeter > 0 And EncoderState.ScansPerMeter > 1 Then
            StatusMessages.StatusText = "System voltage (V)"
            StatusMessages.Show2()
            Dim SystemVoltage As Single = EncoderState.ScansPerMeter / (EncoderState.Long16 / EncoderState.Long15)
            ListBox1.Items.Add(StatusMessages.Value2 & " " & Format(SystemVoltage, "#0.0#"))
        Else
            ListBox1.Items.Add("No data")
        End If

        DepthTextBox.Visible = True
        DepthTextBox.Text = CStr(EncoderState.Factor08)

    End Sub

#Region "Calculate"

    ''' <summary>
    ''' Writes Factor08 back to the MainForm's lblDconst. It then runs the MainForm's two depth
    ''' routines, copies the comment text and refreshes the rulers, in that order. When the active
    ''' form is not a MainForm, nothing happens here.
    ''' </summary>
    Private Sub CalculateValues()

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm
            frm = CType(EncoderState.ActiveScanForm, MainForm)

            frm.lblDconst.Text = EncoderState.Factor08

            frm.CalculateDapthValue()
            frm.RecalculateDepth()
            frm.txtText.Text = TextBox1.Text
            frm.UpdateRulers()
        End If
    End Sub
#End Region


#Region "Support Sub New Version of load data"

#Region "LOADING  as Leer"

    ''' <summary>
    ''' For Flag09, it writes a zero Short at TextLength consecutive byte positions starting at
    ''' TextFlag, then writes zero at bytes 45 and 47 and clears TextLength. For Flag10, it trims
    ''' the tail off the calibration data file. Finally, it copies the comment to MDIParent1 and
    ''' calls SaveGlobalToMe.
    ''' </summary>
    Private Sub SaveGprFile4()
        Dim ReadData3 As Short
        Dim ReadData1 As Short
        ReadData3 = SampleFileConverter.TextFlag
        ReadData1 = SampleFileConverter.TextLength
        ' ReadData1 is zeroed, so every FilePut below that uses it writes 0.
        ReadData1 = 0

        Dim location1 As Short
        Dim location2 As Short
        Dim fileLength As Long

        Dim fnum As Integer
        fnum = FreeFile()
        Dim frm As MainForm

        If EncoderState.Flag09 = True Then
            If SampleFileConverter.TextFlag <> 0 And SampleFileConverter.TextLength <> 0 Then
                FileOpen(fnum, EncoderState.InputFilePath, OpenMode.Binary)
                location2 = ReadData3
                ' In Binary mode, the third FilePut argument is a 1-based byte position, so
                ' TextFlag 500 and TextLength 3 write at positions 500, 501 and 502.
                For location1 = 0 To SampleFileConverter.TextLength - 1
                    FilePut(fnum, ReadData1, location2)
                    location2 = location2 + 1
                Next
                ReadData3 = 0
                SampleFileConverter.TextLength = 0
                FilePut(fnum, ReadData3, 45)
                FilePut(fnum, ReadData1, 47)
                FileClose(fnum)
            End If
        End If

        If EncoderState.Flag10 = True Then
            If CalibrationData._channelCount <> 0 Then
                FileOpen(fnum, CalibrationData._dataFilePath, OpenMode.Binary)
                fileLength = LOF(fnum)
                FileClose(fnum)
                ' Keeps location1 + 1 bytes, since the array's upper bound is location1. For
                ' example, a 1000-byte file with TextLength 20 gives location1 973 and a 974-byte
                ' array.
                location1 = fileLength - (SampleFileConverter.TextLength + 7)
                Dim source(location1) As Byte
                'Reads leer from the binary file into byte array.
                FileOpen(fnum, CalibrationData._dataFilePath, OpenMode.Binary)
                FileGet(fnum, source, 1)
                FileClose(fnum)
                ' Deleting first is what shortens the file; writing the array into the existing
                ' file in Binary mode would leave its old tail in place.
                Kill(CalibrationData._dataFilePath)
                'writes leer from the to file.
                FileOpen(fnum, CalibrationData._dataFilePath, OpenMode.Binary)
                FilePut(fnum, source, 1)
                FileClose(fnum)
            End If

            SampleFileConverter.TextLength = 0
        End If

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            frm = CType(EncoderState.ActiveScanForm, MainForm)
            My.Forms.MDIParent1.TextBox1.Text = TextBox1.Text
            frm.SaveGlobalToMe()
        End If

    End Sub

    ''' <summary>
    ''' Stores the edited comment in TempNewCom and, when a MainForm is active, copies it to
    ''' MDIParent1 and calls SaveGlobalToMe.
    ''' </summary>
    Private Sub SaveGprFile()
        Dim ReadData3 As Short
        Dim ReadData1 As Short
        ReadData3 = SampleFileConverter.TextFlag
        ReadData1 = SampleFileConverter.TextLength

        TempNewCom = TextBox1.Text

        Dim fnum As Integer
        fnum = FreeFile()
        Dim longleercut As String
        longleercut = Space(SampleFileConverter.TextLength)
        longleercut = Trim(TextBox1.Text)


        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            Dim frm As MainForm
            frm = CType(EncoderState.ActiveScanForm, MainForm)
            My.Forms.MDIParent1.TextBox1.Text = TextBox1.Text
            frm.SaveGlobalToMe()
        End If

    End Sub
#End Region

#End Region

    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged

    End Sub

End Class
End Namespace
