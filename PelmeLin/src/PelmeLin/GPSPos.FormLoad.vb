' Sets up the GPS form's load: the handler keeps the form hidden and fills control captions
' through the StatusMessages lookup pattern (set StatusText, call Show2, read Value2). It also
' copies values from the active MainForm's labels into EncoderState and AppSettings3 and fills the
' combo boxes. LoadDataFiles reads two settings files. It builds the shared text in _gridFileText
' and fills cmbData and cmbDataIndex side by side, using SplitLineAtDelimiter through the shared
' fields _datumText, _labelText and _outputText. ParseGridEntries reads _gridFileText, so
' LoadDataFiles must run first. It appends paired entries to lstGridIndex and lstGridName, which
' OnGridNameSelected later maps back into Label4 and AppSettings3.SampleCount.
Imports System.IO
Imports GpsToolkit
Imports App

Namespace PelmeLin
Partial Public Class GPSPos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the caption of each control whose Tag contains the marker string with the trimmed
    ''' lookup result for that Tag. Only the direct children of the form and of GroupBox2 to
    ''' GroupBox5 are visited; controls nested deeper keep their designer text.
    ''' </summary>
    Private Sub ApplyControlTagTexts()
        Dim oCtl As Control
        Dim sTag As String

        StatusMessages.StatusText = StringTable.DecodeString(27150)
        StatusMessages.Show2()
        Text = StatusMessages.Value2

        For Each oCtl In Controls
            ' Once executed, this handler stays in force for the rest of the procedure, so a
            ' failing statement in any of the five loops is skipped rather than stopping the
            ' remaining captions.
            On Error Resume Next
            sTag = oCtl.Tag
            ' VB string equality treats Nothing as empty, so controls with no Tag at all are
            ' skipped here too.
            If sTag = vbNullString Then Continue For
            If sTag.Contains(StringTable.DecodeString(12845)) Then
                StatusMessages.StatusText = oCtl.Tag
                StatusMessages.Show2()
                oCtl.Text = Trim(StatusMessages.Value2)

            End If
        Next
        For Each oCtl In GroupBox2.Controls
            On Error Resume Next
            sTag = oCtl.Tag
            If sTag = vbNullString Then Continue For
            If sTag.Contains(StringTable.DecodeString(12845)) Then
                StatusMessages.StatusText = oCtl.Tag
                StatusMessages.Show2()
                oCtl.Text = Trim(StatusMessages.Value2)

            End If
        Next
        For Each oCtl In GroupBox3.Controls
            On Error Resume Next
            sTag = oCtl.Tag
            If sTag = vbNullString Then Continue For
            If sTag.Contains(StringTable.DecodeString(12845)) Then
                StatusMessages.StatusText = oCtl.Tag
                StatusMessages.Show2()
                oCtl.Text = Trim(StatusMessages.Value2)

            End If
        Next
        For Each oCtl In GroupBox4.Controls
            On Error Resume Next
            sTag = oCtl.Tag
            If sTag = vbNullString Then Continue For
            If sTag.Contains(StringTable.DecodeString(12845)) Then
                StatusMessages.StatusText = oCtl.Tag
                StatusMessages.Show2()
                oCtl.Text = Trim(StatusMessages.Value2)

            End If
        Next
        For Each oCtl In GroupBox5.Controls
            On Error Resume Next
            sTag = oCtl.Tag
            If sTag = vbNullString Then Continue For
            If sTag.Contains(StringTable.DecodeString(12845)) Then
                StatusMessages.StatusText = oCtl.Tag
                StatusMessages.Show2()
                oCtl.Text = Trim(StatusMessages.Value2)

            End If
        Next
    End Sub

    Private Sub InitializeForm(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim iCount As Integer
        Dim iCountR As Integer
        Dim iFF As Single
        Dim oMForm As MainForm

        ' The form stays hidden until the last step of this handler, so intermediate captions and
        ' selections are never shown.
        Me.Visible = False
        _applyPending = False
        ApplyControlTagTexts()
        _projection = New GpsProjection()
        _gridParameters = New GpsGridParameters()
        _secondGridParameters = New GpsGridParameters

        ' The utilities object is created late-bound from a string-table name and given a
        ' registration code before anything else uses it.
        Dim oUtilities As GpsUtilities = CreateObject(StringTable.DecodeString(15089))
        oUtilities.RegistrationCode = StringTable.DecodeString(15140)

        Apply.Enabled = True
        OK_Button.Enabled = True

        CheckBox1.Checked = True
        _displayMode = EncoderState.ReportFormat
        _outputPath = ""

        Dim oInf As New System.Globalization.CultureInfo(StringTable.DecodeString(7128))
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = oInf

        ' Two separate equality checks decide GPS use; if the MainForm label matches neither
        ' string, lblGPS, IsReady and Label12 keep their designer values.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            oMForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
            If oMForm.lblUSEGPS.Text = StringTable.DecodeString(12172) Then
                lblGPS.Text = StringTable.DecodeString(12172)
                AppSettings3.IsReady = False
                StatusMessages.StatusText = StringTable.DecodeString(27165)
                StatusMessages.Show2()
                Label12.Text = StatusMessages.Value2
                Label12.Visible = True
            End If
            If oMForm.lblUSEGPS.Text = StringTable.DecodeString(9950) Then
                lblGPS.Text = StringTable.DecodeString(9950)
                AppSettings3.IsReady = True
                Label12.Visible = False
            End If
            ' iFF stays 0 when no MainForm is active, so the version checks below add no extra
            ' format entry in that case.
            iFF = oMForm.lblSoftR.Text
            lblSoftV.Text = iFF
        End If

        FormatComboBox.Items.Clear()
        StatusMessages.StatusText = StringTable.DecodeString(27180)
        StatusMessages.Show2()
        iCount = FormatComboBox.Items.Add(StatusMessages.Value2 & StringTable.DecodeString(27195))
        StatusMessages.StatusText = StringTable.DecodeString(27208)
        StatusMessages.Show2()
        StatusMessages.PreviousMessage = StatusMessages.Value2
        iCountR = FormatComboBox.Items.Add(StatusMessages.Value2 & StringTable.DecodeString(27223)) 'Default

        ' Worked case: iFF = 6.7 adds the 27234 entry and makes iCountR its index; iFF = 6.0 adds
        ' the 27255 entry; iFF = 5.0 adds nothing. Flag07 is read here, before the later block
        ' that can set it.
        If EncoderState.Flag07 Then
            If iFF >= 6.5F Then
                iCountR = FormatComboBox.Items.Add(StringTable.DecodeString(27234))
            ElseIf iFF >= 5.9F Then
                FormatComboBox.Items.Add(StringTable.DecodeString(27255))
            End If
        End If
        ' Index 1 is the entry added second above, which is always present, so this selection
        ' cannot run past the list.
        FormatComboBox.Text = FormatComboBox.Items.Item(1)   'Default

        lblGPSName.Text = My.Computer.FileSystem.GetName(EncoderState.OpenedFilePath)
        Button2.BackColor = AppSettings3.HighlightColor
        cmbDec.Items.Clear()
        Dim idc0 As Integer
        Dim idc1 As Integer
        Dim idc2 As Integer
        Dim idc3 As Integer
        idc0 = cmbDec.Items.Add(StringTable.DecodeString(12172))
        idc1 = cmbDec.Items.Add(StringTable.DecodeString(9950))
        idc2 = cmbDec.Items.Add(StringTable.DecodeString(12175))
        idc3 = cmbDec.Items.Add(StringTable.DecodeString(12178))
        ' OnDecimalsChanged stores SelectedIndex into Channel, and here Channel is written back as
        ' the combo's Text.
        cmbDec.Text = AppSettings3.Channel

        cmbBoxLL.Items.Clear()
        Dim ill As Integer
        Dim iur As Integer

        ill = cmbBoxLL.Items.Add(StringTable.DecodeString(15234))
        iur = cmbBoxLL.Items.Add(StringTable.DecodeString(15251))
        ' Only FilterMode values 0 and 1 pick an item; any other value leaves cmbBoxLL with no
        ' text chosen.
        If AppSettings3.FilterMode = 0 Then cmbBoxLL.Text = StringTable.DecodeString(15234)
        If AppSettings3.FilterMode = 1 Then cmbBoxLL.Text = StringTable.DecodeString(15251)
        ' Range 0 selects the up radio button; every other value selects rbDown.
        If AppSettings3.Range = 0 Then UpDirectionRadio.Checked = True Else rbDown.Checked = True

        ' VB's Or evaluates both sides; if either count is zero, grid inclusion and both mode
        ' codes are reset.
        If AppSettings3.SampleCount = 0 Or AppSettings3.DataIndexValue = 0 Then
            IncludeGridCheckBox.Checked = False
            AppSettings3.ChannelMode = 0
            AppSettings3.ModeCode = 0
        End If

        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            oMForm = DirectCast(EncoderState.ActiveScanForm, MainForm)
            EncoderState.WorkFilePath = oMForm.lblTempF.Text
            ' The MainForm label text is converted to Int16 here and decides below which
            ' EncoderState flag is raised.
            Dim iFF0 As Int16 = oMForm.lblIsFile.Text
            EncoderState.SampleCount = oMForm.lblSampl.Text
            ' ReDim takes an upper bound, so each array gets TotalTraceCount + 1 elements and any earlier
            ' contents are cleared.
            ReDim _gridXValues(EncoderState.TotalTraceCount)
            ReDim _gridYValues(EncoderState.TotalTraceCount)

            AppSettings3.Offset1 = oMForm.lblMarkV.Text
            txtMarkersD.Text = AppSettings3.Offset1

            ' Any label text other than the 12172 string turns grid inclusion on.
            If oMForm.lblNgr.Text = StringTable.DecodeString(12172) Then IncludeGridCheckBox.Checked = False Else IncludeGridCheckBox.Checked = True
            If oMForm.lblUSEGPS.Text = StringTable.DecodeString(12172) Then
                AppSettings3.IsReady = False
            End If
            If oMForm.lblUSEGPS.Text = StringTable.DecodeString(9950) Then
                AppSettings3.IsReady = True
            End If

            ' Reads the files named by AppSettings3.UnitText and NameText and selects the saved
            ' cmbData entry.
            LoadDataFiles()

            cmbDMode.Items.Clear()
            StatusMessages.StatusText = StringTable.DecodeString(27276)
            StatusMessages.Show2()
            Dim ice As Integer = cmbDMode.Items.Add(StatusMessages.Value2)
            StatusMessages.StatusText = StringTable.DecodeString(27291)
            StatusMessages.Show2()
            Dim inr As Integer = cmbDMode.Items.Add(StringTable.DecodeString(27306))
            cmbDMode.Text = StringTable.DecodeString(27306)
            ' The second mode entry is the one selected, and ModeCode follows it as 1.
            AppSettings3.ModeCode = 1

            lblMinV.Text = oMForm.lblMinVal.Text
            ' A non-zero minimum from MainForm overrides the markers value written at 178.
            If Not lblMinV.Text = 0 Then txtMarkersD.Text = lblMinV.Text


            ' Only the values 0, 1, 2 and 5 raise a flag, one each; flags are set to True here and
            ' never cleared.
            If iFF0 = 0 Then EncoderState.Flag07 = True
            If iFF0 = 1 Then EncoderState.Flag09 = True
            If iFF0 = 2 Then EncoderState.Flag10 = True
            If iFF0 = 5 Then EncoderState.Flag13 = True
            EncoderState.ScansPerMeter = oMForm.lblScMet.Text
            Label11.Text = oMForm.lblScanSec.Text
            ' With zero scans per meter, the optSW option is disabled.
            If EncoderState.ScansPerMeter = 0.00 Then
                optSW.Enabled = False
            Else
                optSW.Enabled = True
            End If
        End If

        ' Both indices read -1 when their list has no selection.
        _zoneNumber = cmbData.SelectedIndex
        _hemisphereCode = lstGridName.SelectedIndex
        Me.Visible = True

    End Sub

    Private Sub LoadDataFiles()
        Dim stemp As String

        cmbDataIndex.Items.Clear()
        cmbData.Items.Clear()
        ' Resetting to Nothing lets the concatenations below start from an empty string.
        _gridFileText = Nothing
        stemp = AppSettings3.UnitText
        Dim oText As StreamReader
        oText = New StreamReader(stemp)
        Do While oText.Peek <> -1
            _gridText = oText.ReadLine()
            ' Blank lines are skipped. Every other line is wrapped with one of two string pairs,
            ' depending on whether it already contains the marker.
            If _gridText = "" Then Continue Do
            If Not _gridText.Contains(StringTable.DecodeString(15298)) Then
                _gridFileText = _gridFileText & StringTable.DecodeString(15301) & _gridText & StringTable.DecodeString(15310)
            Else
                _gridFileText = _gridFileText & _gridText & StringTable.DecodeString(15321)
            End If
        Loop
        oText.Close()

        stemp = AppSettings3.NameText
        oText = New StreamReader(stemp)
        Do While oText.Peek <> -1
            _datumText = oText.ReadLine()
            ' SplitLineAtDelimiter only appends, so both results are cleared before each line.
            _outputText = Nothing
            _labelText = Nothing
            SplitLineAtDelimiter()

            ' Both combos receive one item per line in the same order, so an index in cmbData
            ' names the same line in cmbDataIndex.
            Dim iiok As Integer = cmbData.Items.Add(_outputText)
            Dim iiok2 As Integer = cmbDataIndex.Items.Add(_labelText)
        Loop
        oText.Close()
        ' SelectedDataIndex must be below the number of lines read, or the item lookup fails.
        cmbData.Text = cmbData.Items(AppSettings3.SelectedDataIndex)
    End Sub

    ''' <summary>
    ''' Looks up cmbData's text in _gridFileText and, for each match, appends code and name pairs to
    ''' the two grid lists without clearing them first. On Error Resume Next lets failing substring
    ''' reads be skipped.
    ''' </summary>
    Private Sub ParseGridEntries()
        On Error Resume Next
        Dim iStart As Integer
        Dim iSub1 As Integer
        Dim iSub2 As Integer
        Dim iR As Integer
        Dim iiR As Int32
        Dim iiC As Char

        Dim sSubString As String
        Dim sSubGrName As String
        Dim stempindex As String = cmbData.Text
        Dim stempF As String = _gridFileText


        'На тему получения индексов всех вхождений подстроки в строку
        Dim aFIndex() As Integer = {0}
        Dim sourceStr As String = stempF
        Dim theList As New List(Of String)
        Dim pos As Integer = 0
        Dim iFound As Integer = 0
        Dim iSubIndex As Integer

        ' After each match, the search resumes at the next marker after it, not at the next
        ' character. Example: a match at 10 and a marker at 40 resume the search at 40. With no
        ' later marker the loop ends.
        Do While pos <> -1
            pos = sourceStr.IndexOf(stempindex, pos)
            If pos <> -1 Then
                ReDim Preserve aFIndex(iFound)
                aFIndex(iFound) = pos
                iFound = iFound + 1
                iSubIndex = sourceStr.IndexOf(StringTable.DecodeString(15298), pos + 1)
                pos = iSubIndex
            End If
        Loop

        sSubGrName = Nothing
        If iFound < 1 Then Exit Sub
        For iR = 0 To iFound - 1
            iiR = aFIndex(iR)
            ' A match at position 0, or an unfilled slot, ends the whole routine rather than just
            ' this match.
            If iiR <= 0 Then Exit Sub
            For iStart = iiR To stempF.Length
                iSub2 = iStart
                iiC = stempF.Substring(iStart, 1)
                If iiC = StringTable.DecodeString(15330) Then Exit For
            Next

            ' This pass scans from just after the match up to the 15333 character. At each marker
            ' it takes the seven characters after it as the code, then collects characters from
            ' eight past the marker up to the 15336 character as the name. Example: a marker at 50
            ' gives a code from 51 to 57 and a name starting at 58.
            For iStart = iiR + 1 To stempF.Length
                iiC = stempF.Substring(iStart, 1)
                If iiC = StringTable.DecodeString(15333) Then Exit For
                If iiC = StringTable.DecodeString(15298) Then
                    iSub1 = iStart + 1
                    iSub2 = iStart + 8
                    sSubString = stempF.Substring(iSub1, 7)
                    lstGridIndex.Items.Add(sSubString)

                    sSubGrName = Nothing
                    For iSub1 = iSub2 To stempF.Length - 1
                        iiC = stempF.Substring(iSub1, 1)
                        If iiC = StringTable.DecodeString(15336) Then
                            lstGridName.Items.Add(sSubGrName)
                            stempindex = sSubGrName
                            Exit For
                        Else
                            sSubGrName = sSubGrName & iiC
                        End If
                    Next
                End If
            Next

        Next

    End Sub


    ''' <summary>
    ''' Uses the selected position to read the code at the same position in lstGridIndex. Val keeps
    ''' only the leading number, so "0012abc" gives 12. Any error jumps to the end and leaves the
    ''' settings as they were.
    ''' </summary>
    Private Sub OnGridNameSelected(sender As Object, e As EventArgs) Handles lstGridName.SelectedIndexChanged
        On Error GoTo SELEndd
        Dim iSIndex As Int16

        iSIndex = lstGridName.SelectedIndex
        Label4.Text = lstGridIndex.Items(iSIndex)
        AppSettings3.SelectedGridNameIndex = iSIndex
        AppSettings3.SampleCount = Val(Label4.Text)
SELEndd:
    End Sub

    ''' <summary>
    ''' With the four items filled at load, the stored value is 0 to 3, or -1 when the selection is
    ''' cleared.
    ''' </summary>
    Private Sub OnDecimalsChanged(sender As Object, e As EventArgs) Handles cmbDec.SelectedIndexChanged
        AppSettings3.Channel = cmbDec.SelectedIndex
    End Sub

    ''' <summary>
    ''' Characters before the first delimiter go to _labelText and those after it go to _outputText.
    ''' For a six-character line with the delimiter at index 2, characters 0 to 1 become the label
    ''' and 3 to 5 the output. With no delimiter, i2 is -1, so the whole line goes to _outputText.
    ''' Int16 indices limit lines to 32767 characters.
    ''' </summary>
    Private Sub SplitLineAtDelimiter()
        Dim i As Int16
        Dim i2 As Int16
        Dim tmpC As Char
        i2 = _datumText.IndexOf(StringTable.DecodeString(15330))
        For i = 0 To i2 - 1
            tmpC = _datumText.Substring(i, 1)
            _labelText = _labelText & tmpC
        Next

        For i = i2 + 1 To _datumText.Length - 1
            tmpC = _datumText.Substring(i, 1)
            _outputText = _outputText & tmpC
        Next

    End Sub

    Public Sub ReadMarkers()

    End Sub
End Class
End Namespace
