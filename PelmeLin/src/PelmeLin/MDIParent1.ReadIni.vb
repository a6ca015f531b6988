' Loads the program's saved settings from one INI section into shared state holders such as
' EncoderState, SignalBuffers, PlotSettings, DrawState, AppSettings and RuntimeOptions, and pushes
' some of them onto this form's controls. ReadINI reads each key in turn through
' IniFile.ReadIniString and converts the text with CShort, CInt, CLng, CSng, CByte or CStr. For
' some keys it then replaces zero, out-of-range or marker values with defaults. Groups of three
' numeric reads are later combined into Color values with Color.FromArgb, and the two drawing
' colors are rendered into small bitmaps for toolbar images. The owner name and organization fall
' back first to a one-time file in InstallFolder and then to WinOwnervb. EncoderState.IniFilePath,
' EncoderState.InstallFolder and _documentsPath must hold their paths before the call.
Imports System.IO
Imports App

Namespace PelmeLin
Partial Public Class MDIParent1
    Inherits Form


    ''' <summary>
    ''' The routine returns nothing and works only through side effects: it assigns the shared
    ''' fields and updates menu items, labels and images on this form, so the form's controls must
    ''' already exist when it is called.
    ''' </summary>
    Public Sub ReadINI()

        ' An exception in any statement skips just that statement, and execution goes on with the
        ' next one. Such exceptions include CShort on text that is empty or not a number, or on a
        ' value too big for the target type. The target field then keeps whatever it held before
        ' this call. The default checks below test the field after the assignment, so they also
        ' see a value left over from before.
        On Error Resume Next
        Dim sz2, sz3 As String
        ' Every read uses the file named by IniFilePath and the single section in sz2, so IniFilePath must
        ' be set before this routine runs. sz3 is reassigned before each read to hold the decoded
        ' key name.
        Dim sz1 As String = EncoderState.IniFilePath
        sz2 = StringTable.DecodeString(50190)
        sz3 = StringTable.DecodeString(50197)
        Dim bmp As Bitmap
        Dim szValue As String
        ' The VB conversion functions round fractional text to the nearest even integer on halves,
        ' so a stored 2.5 becomes 2 and a stored 3.5 becomes 4, both here and in every CShort or
        ' CInt read below.
        StatusMessages.LanguageIndex = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50210)
        EncoderState.Int03 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50219)
        ' CLng accepts much larger numbers than CShort, so this value can go past 32767 before the
        ' check below.
        EncoderState.Long15 = CLng(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' A zero or negative count becomes 500. For example, a stored -1 ends as 500 and a stored
        ' 750 is kept. If the read fails, the check applies to the value left from before.
        If EncoderState.Long15 <= 0 Then EncoderState.Long15 = 500
        sz3 = StringTable.DecodeString(50240)
        EncoderState.AscanVisible = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' AscanVisible is limited to 0 or 1, and any other value becomes 0.
        If EncoderState.AscanVisible < 0 Or EncoderState.AscanVisible > 1 Then EncoderState.AscanVisible = 0
        sz3 = StringTable.DecodeString(50259)
        EncoderState.LengthUnitCode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' LengthUnitCode is limited to 0 to 3, and any other value becomes 0.
        If EncoderState.LengthUnitCode < 0 Or EncoderState.LengthUnitCode > 3 Then EncoderState.LengthUnitCode = 0

        sz3 = StringTable.DecodeString(50270)
        ' RulerRed, RulerGreen and RulerBlue stay separate integers until they are combined into
        ' Color01 after all the other color groups are read.
        EncoderState.RulerRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50283)
        EncoderState.RulerGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50300)
        EncoderState.RulerBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50315)
        ' The two ruler modes, the scale mode and the three hidden flags are stored as read, with
        ' no range check, so any Short value the file holds reaches the state fields.
        EncoderState.LeftRulerMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50324)
        EncoderState.RightRulerMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50333)
        EncoderState.HorizontalScaleMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50342)
        EncoderState.LeftRulerHidden = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50353)
        EncoderState.RightRulerHidden = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50364)
        EncoderState.GridHidden = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50375)
        EncoderState.Short19 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50384)
        EncoderState.PaletteTransform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50391)
        EncoderState.SelectedPaletteName = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.SelectedPaletteName) = 0 Then EncoderState.SelectedPaletteName = StringTable.DecodeString(50398)

        sz3 = StringTable.DecodeString(50415)
        EncoderState.PaletteLayer1Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' The selected palette and layer 1 share the default decoded from 50398, while layers 2 to
        ' 8 each take their own decoded default.
        If CDbl(EncoderState.PaletteLayer1Name) = 0 Then EncoderState.PaletteLayer1Name = StringTable.DecodeString(50398)

        sz3 = StringTable.DecodeString(50426)
        EncoderState.PaletteLayer2Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer2Name) = 0 Then EncoderState.PaletteLayer2Name = StringTable.DecodeString(50437)

        sz3 = StringTable.DecodeString(50454)
        EncoderState.PaletteLayer3Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer3Name) = 0 Then EncoderState.PaletteLayer3Name = StringTable.DecodeString(50465)

        sz3 = StringTable.DecodeString(50482)
        EncoderState.PaletteLayer4Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer4Name) = 0 Then EncoderState.PaletteLayer4Name = StringTable.DecodeString(50493)

        sz3 = StringTable.DecodeString(50510)
        EncoderState.PaletteLayer5Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer5Name) = 0 Then EncoderState.PaletteLayer5Name = StringTable.DecodeString(50521)

        sz3 = StringTable.DecodeString(50538)
        EncoderState.PaletteLayer6Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer6Name) = 0 Then EncoderState.PaletteLayer6Name = StringTable.DecodeString(50549)

        sz3 = StringTable.DecodeString(50566)
        EncoderState.PaletteLayer7Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer7Name) = 0 Then EncoderState.PaletteLayer7Name = StringTable.DecodeString(50577)

        sz3 = StringTable.DecodeString(50594)
        EncoderState.PaletteLayer8Name = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If CDbl(EncoderState.PaletteLayer8Name) = 0 Then EncoderState.PaletteLayer8Name = StringTable.DecodeString(50605)

        sz3 = StringTable.DecodeString(50622)
        EncoderState.Palette1Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette1Transform = 0 Then EncoderState.Palette1Transform = 0

        sz3 = StringTable.DecodeString(50633)
        EncoderState.Palette2Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette2Transform = 0 Then EncoderState.Palette2Transform = 0

        sz3 = StringTable.DecodeString(50644)
        EncoderState.Palette3Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette3Transform = 0 Then EncoderState.Palette3Transform = 0

        sz3 = StringTable.DecodeString(50655)
        EncoderState.Palette4Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette4Transform = 0 Then EncoderState.Palette4Transform = 0

        sz3 = StringTable.DecodeString(50666)
        EncoderState.Palette5Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette5Transform = 0 Then EncoderState.Palette5Transform = 0

        sz3 = StringTable.DecodeString(50677)
        EncoderState.Palette6Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette6Transform = 0 Then EncoderState.Palette6Transform = 0

        sz3 = StringTable.DecodeString(50688)
        EncoderState.Palette7Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette7Transform = 0 Then EncoderState.Palette7Transform = 0

        sz3 = StringTable.DecodeString(50699)
        EncoderState.Palette8Transform = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.Palette8Transform = 0 Then EncoderState.Palette8Transform = 0

        sz3 = StringTable.DecodeString(50710)
        EncoderState.PaletteColorCount = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50717)
        ' The next twelve integer reads are four red, green and blue triples that are combined
        ' into Color02, Color03, Color05 and Color06 further down. Each component must lie between
        ' 0 and 255 for that step to succeed.
        EncoderState.TraceBackRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50738)
        EncoderState.TraceBackGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50763)
        EncoderState.TraceBackBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50786)
        EncoderState.AverageLineRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50807)
        EncoderState.AverageLineGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50832)
        EncoderState.AverageLineBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50855)
        EncoderState.WiggleBackRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50876)
        EncoderState.WiggleBackGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50901)
        EncoderState.WiggleBackBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50924)
        EncoderState.WiggleLineRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50945)
        EncoderState.WiggleLineGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(50970)
        EncoderState.WiggleLineBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50993)
        EncoderState.Short33 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(50998)
        EncoderState.ScanViewMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        ' This reads the same key as AscanVisible above a second time and assigns it without the 0-to-1
        ' range check.
        sz3 = StringTable.DecodeString(50240)
        EncoderState.AscanVisible = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51013)
        EncoderState.WiggleAmplitude = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51020)
        EncoderState.WiggleTraceSpacing = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51031)
        EncoderState.WiggleFillMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        ' Color.FromArgb with three arguments builds an opaque color and throws when a component
        ' is below 0 or above 255. Under Resume Next, that leaves the color at its previous value
        ' while the component fields keep the new numbers. For example, red 300 with green 0 and
        ' blue 0 leaves Color02 unchanged.
        EncoderState.Color02 = Color.FromArgb(EncoderState.TraceBackRed, EncoderState.TraceBackGreen, EncoderState.TraceBackBlue)
        EncoderState.Color03 = Color.FromArgb(EncoderState.AverageLineRed, EncoderState.AverageLineGreen, EncoderState.AverageLineBlue)
        EncoderState.Color05 = Color.FromArgb(EncoderState.WiggleBackRed, EncoderState.WiggleBackGreen, EncoderState.WiggleBackBlue)
        EncoderState.Color06 = Color.FromArgb(EncoderState.WiggleLineRed, EncoderState.WiggleLineGreen, EncoderState.WiggleLineBlue)
        EncoderState.Color01 = Color.FromArgb(EncoderState.RulerRed, EncoderState.RulerGreen, EncoderState.RulerBlue)

        ' SourceFormatCode copies Int03 as it stands here, after the read above. Moving this copy earlier
        ' would copy the old value.
        EncoderState.SourceFormatCode = EncoderState.Int03

        sz3 = StringTable.DecodeString(51040)
        EncoderState.RecentFileCount = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' RecentFileCount is the number of stored recent-file entries. Each slot reads three keys, fills
        ' index 0 to 3 of Strings02, Strings01 and Shorts02, and shows the matching menu item. A
        ' slot whose first value equals the decoded string 11825 is skipped, so its arrays and
        ' menu item keep their previous state.
        If EncoderState.RecentFileCount >= 1 Then
            sz3 = StringTable.DecodeString(51063)
            EncoderState.RecentFile1Path = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
            ' The string decoded from 11825 marks an unused slot. The same marker is tested
            ' against ProjectPath further down.
            If EncoderState.RecentFile1Path <> StringTable.DecodeString(11825) Then
                EncoderState.Strings02(0) = EncoderState.RecentFile1Path
                sz3 = StringTable.DecodeString(51070)
                EncoderState.Strings01(0) = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
                sz3 = StringTable.DecodeString(51077)
                EncoderState.Shorts02(0) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
                ' The menu caption comes from Strings01, the slot's second key, not from the path
                ' stored in Strings02.
                mnuFile1.Text = EncoderState.Strings01(0)
                mnuFile1.Visible = True
            End If
        End If
        ' The slot tests are cumulative, so a count of 2 fills slots one and two. If the count
        ' read fails, the previous RecentFileCount decides how many slots are read.
        If EncoderState.RecentFileCount >= 2 Then
            sz3 = StringTable.DecodeString(51084)
            EncoderState.RecentFile2Path = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
            If EncoderState.RecentFile2Path <> StringTable.DecodeString(11825) Then
                EncoderState.Strings02(1) = EncoderState.RecentFile2Path
                sz3 = StringTable.DecodeString(51091)
                EncoderState.Strings01(1) = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
                sz3 = StringTable.DecodeString(51098)
                EncoderState.Shorts02(1) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
                mnuFile2.Text = EncoderState.Strings01(1)
                mnuFile2.Visible = True
            End If
        End If
        If EncoderState.RecentFileCount >= 3 Then
            sz3 = StringTable.DecodeString(51105)
            sz3 = StringTable.DecodeString(51105)
            EncoderState.RecentFile3Path = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
            If EncoderState.RecentFile3Path <> StringTable.DecodeString(11825) Then
                EncoderState.Strings02(2) = EncoderState.RecentFile3Path
                sz3 = StringTable.DecodeString(51112)
                EncoderState.Strings01(2) = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
                sz3 = StringTable.DecodeString(51119)
                EncoderState.Shorts02(2) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
                mnuFile3.Text = EncoderState.Strings01(2)
                mnuFile3.Visible = True
            End If
        End If
        ' This slot is reached only when the count equals 4 exactly, unlike the greater-or-equal
        ' tests of the first three slots.
        If EncoderState.RecentFileCount = 4 Then
            sz3 = StringTable.DecodeString(51126)
            EncoderState.RecentFile4Path = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
            If EncoderState.RecentFile4Path <> StringTable.DecodeString(11825) Then
                EncoderState.Strings02(3) = EncoderState.RecentFile4Path
                sz3 = StringTable.DecodeString(51133)
                EncoderState.Strings01(3) = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
                sz3 = StringTable.DecodeString(51140)
                EncoderState.Shorts02(3) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
                mnuFile4.Text = EncoderState.Strings01(3)
                mnuFile4.Visible = True
            End If
        End If

        sz3 = StringTable.DecodeString(51147)
        EncoderState.Short43 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' Short43 maps to the inverted flag in reverse: 0 sets IsInverted and 1 clears it, while
        ' any other value leaves IsInverted as it was.
        If EncoderState.Short43 = 0 Then SignalBuffers.IsInverted = True
        If EncoderState.Short43 = 1 Then SignalBuffers.IsInverted = False

        sz3 = StringTable.DecodeString(51154)
        SignalBuffers.PeakIndex = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51169)
        SignalBuffers.ChannelCount = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51192)
        ' OutputFolder and OutputFileName are kept as text, without any check that the folder or
        ' file exists.
        SignalBuffers.OutputFolder = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51201)
        SignalBuffers.OutputFileName = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51210)
        SignalBuffers.ColorIndex = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51221)
        SignalBuffers.SegmentIndex = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51232)
        PlotSettings.LeftMargin = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51239)
        SignalBuffers.GridColumns = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51256)
        SignalBuffers.GridRows = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51277)
        SignalBuffers.GridSpacing = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' PlotColor takes GridColumns as red, GridRows as green and GridSpacing as blue, so all
        ' three must lie in 0 to 255 or PlotColor keeps its previous value.
        SignalBuffers.PlotColor = Color.FromArgb(SignalBuffers.GridColumns, SignalBuffers.GridRows, SignalBuffers.GridSpacing)

        sz3 = StringTable.DecodeString(51296)
        PlotSettings.TopMargin = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51311)
        PlotSettings.LineStyle = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51328)
        PlotSettings.RightMargin = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51339)
        PlotSettings.FontSize = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51350)
        TimingSettings.TimingFlagA = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' A stored 0 becomes 1 for TimingFlagA, and the next check turns a 0 into 2 for
        ' TimingFlagB. Nonzero values, including negative ones, are kept.
        If TimingSettings.TimingFlagA = 0 Then TimingSettings.TimingFlagA = 1

        sz3 = StringTable.DecodeString(51359)
        TimingSettings.TimingFlagB = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If TimingSettings.TimingFlagB = 0 Then TimingSettings.TimingFlagB = 2

        sz3 = StringTable.DecodeString(8786)
        EncoderState.WiggleFillThreshold = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51368)
        SerialShieldNative.LicenseCount = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51373)
        EncoderState.Short45 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51380)
        PlotSettings.PlotHeight = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51405)
        PlotSettings.GridCount = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51428)
        PlotSettings.PlotWidth = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' AxisColor uses the three values in a different order from the reads: PlotWidth, read
        ' last, is red; PlotHeight, read first, is green; GridCount is blue.
        PlotSettings.AxisColor = Color.FromArgb(PlotSettings.PlotWidth, PlotSettings.PlotHeight, PlotSettings.GridCount)

        sz3 = StringTable.DecodeString(51449)
        AppSettings3.SelectedDataIndex = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51470)
        AppSettings3.SelectedGridNameIndex = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51489)
        AppSettings3.EndIndex = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51514)
        AppSettings3.StepCount = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51537)
        AppSettings3.StartIndex = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' HighlightColor also reorders its inputs: StartIndex, read last, is red, EndIndex is
        ' green and StepCount is blue. Stored values 10, 20 and 30 for EndIndex, StepCount and
        ' StartIndex give red 30, green 10 and blue 20.
        AppSettings3.HighlightColor = Color.FromArgb(AppSettings3.StartIndex, AppSettings3.EndIndex, AppSettings3.StepCount)

        sz3 = StringTable.DecodeString(51558)
        ' CSng parses the text with the current culture's number format, so the decimal separator
        ' written in the file must match the culture the program runs under.
        AppSettings3.Offset1 = CSng(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51569)
        AppSettings3.ModeCode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51576)
        AppSettings3.Channel = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51583)
        AppSettings3.FilterMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51596)
        AppSettings3.Range = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51603)
        HyperbolaState.ColorR1 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51610)
        HyperbolaState.ColorG1 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51617)
        HyperbolaState.ColorB1 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' HyperbolaState gets two separate color triples, each combined right after its own three
        ' reads, so a bad component in the first triple does not stop Color2 from being built.
        HyperbolaState.Color1 = Color.FromArgb(HyperbolaState.ColorR1, HyperbolaState.ColorG1, HyperbolaState.ColorB1)

        sz3 = StringTable.DecodeString(51624)
        HyperbolaState.ColorR2 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51633)
        HyperbolaState.ColorG2 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51642)
        HyperbolaState.ColorB2 = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        HyperbolaState.Color2 = Color.FromArgb(HyperbolaState.ColorR2, HyperbolaState.ColorG2, HyperbolaState.ColorB2)

        ' CropRange takes fixed values here, not file values, so each call overwrites whatever was
        ' set earlier.
        CropRange.Value1 = 4
        CropRange.Value2 = 2

        sz3 = StringTable.DecodeString(51651)
        EncoderState.Short51 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51666)
        RuntimeOptions.Pitch = CSng(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51677)
        AppState.ProjectPath = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' A ProjectPath equal to the marker decoded from 11825 is turned into an empty string.
        ' This is the same marker that flags an unused recent-file slot.
        If AppState.ProjectPath = StringTable.DecodeString(11825) Then AppState.ProjectPath = ""

        sz3 = StringTable.DecodeString(51696)
        ' Ten groups follow, for index 0 to 9. Each group reads one value into Lookup, Table and
        ' Scratch at the same index, from three distinct keys. The three arrays need at least ten
        ' elements, since an index past their bounds would only be skipped by Resume Next.
        RuntimeOptions.Lookup(0) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51703)
        RuntimeOptions.Table(0) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51710)
        RuntimeOptions.Scratch(0) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51717)
        RuntimeOptions.Lookup(1) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51724)
        RuntimeOptions.Table(1) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51731)
        RuntimeOptions.Scratch(1) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51738)
        RuntimeOptions.Lookup(2) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51745)
        RuntimeOptions.Table(2) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51752)
        RuntimeOptions.Scratch(2) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51759)
        RuntimeOptions.Lookup(3) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51766)
        RuntimeOptions.Table(3) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51773)
        RuntimeOptions.Scratch(3) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51780)
        RuntimeOptions.Lookup(4) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51787)
        RuntimeOptions.Table(4) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51794)
        RuntimeOptions.Scratch(4) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51801)
        RuntimeOptions.Lookup(5) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51808)
        RuntimeOptions.Table(5) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51815)
        RuntimeOptions.Scratch(5) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51822)
        RuntimeOptions.Lookup(6) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51829)
        RuntimeOptions.Table(6) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51836)
        RuntimeOptions.Scratch(6) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51843)
        RuntimeOptions.Lookup(7) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51850)
        RuntimeOptions.Table(7) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51857)
        RuntimeOptions.Scratch(7) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51864)
        RuntimeOptions.Lookup(8) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51871)
        RuntimeOptions.Table(8) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51878)
        RuntimeOptions.Scratch(8) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51885)
        RuntimeOptions.Lookup(9) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51892)
        RuntimeOptions.Table(9) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51899)
        RuntimeOptions.Scratch(9) = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51906)
        ' DataFolder is stored as read. Unlike the five output folders further down, it has no
        ' marker replacement.
        PathSettings.DataFolder = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51919)
        EncoderState.Short70 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51926)
        EncoderState.Short71 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51933)
        EncoderState.Short72 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51942)
        EncoderState.GainFunctionMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51949)
        EncoderState.Short74 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51968)
        EncoderState.Short75 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(51975)
        DrawState.ObjectRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51984)
        DrawState.ObjectGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(51993)
        DrawState.ObjectBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' The three labels show the stored numbers even when FromArgb fails on an out-of-range
        ' component and ObjectColor keeps its old value.
        DrawState.ObjectColor = Color.FromArgb(DrawState.ObjectRed, DrawState.ObjectGreen, DrawState.ObjectBlue)
        RedObjectLabel.Text = CStr(DrawState.ObjectRed)
        GreenObjectLabel.Text = CStr(DrawState.ObjectGreen)
        BlueObjectLabel.Text = CStr(DrawState.ObjectBlue)

        sz3 = StringTable.DecodeString(52002)
        DrawState.DrawOption1 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52011)
        DrawState.DrawOption2 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52018)
        DrawState.DrawOption3 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52031)
        DrawState.DrawOption4 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(1424)
        DrawState.DrawOption5 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52046)
        DrawState.DrawSize = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' A size of 0 becomes 10, while negative values are kept as they are.
        If DrawState.DrawSize = 0 Then DrawState.DrawSize = 10

        sz3 = StringTable.DecodeString(52061)
        DrawState.BorderMode = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' Only a BorderMode of exactly 1 selects the bordered image. A 0, any other number, or a
        ' value left from before when the read fails selects the image without a border.
        If DrawState.BorderMode = 1 Then
            tsRender.Image = tsBorder.Image
        Else
            tsRender.Image = tsBorderNo.Image
        End If

        sz3 = StringTable.DecodeString(52074)
        DrawState.RenderRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52091)
        DrawState.RenderGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52108)
        DrawState.RenderBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        DrawState.RenderColor = Color.FromArgb(DrawState.RenderRed, DrawState.RenderGreen, DrawState.RenderBlue)

        ' BackColor has to be set before DrawToBitmap, because the 14 by 14 bitmap captures the
        ' picture box as it looks at that moment, and that capture becomes the button image.
        picColor.BackColor = DrawState.ObjectColor
        bmp = New Bitmap(14, 14)
        picColor.DrawToBitmap(bmp, New Rectangle(0, 0, 14, 14))
        btnObjColor.Image = bmp

        picColor2.BackColor = DrawState.RenderColor
        ' A second Bitmap is created for the render color, so btnObjColor and objRender each get
        ' their own image.
        bmp = New Bitmap(14, 14)
        ' Here the rectangle uses the bitmap's own width and height, which are the same 14 by 14
        ' as in the first capture.
        picColor2.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        objRender.Image = bmp

        sz3 = StringTable.DecodeString(52125)
        PlotSettings.MinX = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52142)
        PlotSettings.MaxX = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52163)
        PlotSettings.MinY = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' GridColor is built from the three values read just above, as red, green and blue.
        PlotSettings.GridColor = Color.FromArgb(PlotSettings.MinX, PlotSettings.MaxX, PlotSettings.MinY)

        sz3 = StringTable.DecodeString(52182)
        PlotSettings.MarkerSize = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52191)
        PlotSettings.Precision = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52200)
        ' Names found under these two keys take precedence. The two fallbacks below run only when
        ' both came back empty.
        EncoderState.OwnerName = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52205)
        EncoderState.OwnerOrganization = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))

        If EncoderState.OwnerName = "" And EncoderState.OwnerOrganization = "" Then
            ' The owner file sits in the folder held by InstallFolder, so InstallFolder must be set before this
            ' point.
            Dim szFile As String = EncoderState.InstallFolder & StringTable.DecodeString(52210)
            ' If the file is missing, both fields stay empty and the next block asks WinOwnervb
            ' instead.
            If File.Exists(szFile) Then
                Dim sr As New StreamReader(szFile)
                Do While sr.Peek() <> -1
                    Dim szLine As String = sr.ReadLine()
                    ' OwnerName takes the first non-empty line and OwnerOrganization the next non-empty line.
                    ' A file with a single line leaves OwnerOrganization empty, and later lines are ignored.
                    If EncoderState.OwnerName = "" Then
                        EncoderState.OwnerName = szLine
                    ElseIf EncoderState.OwnerOrganization = "" Then
                        EncoderState.OwnerOrganization = szLine
                    End If
                Loop
                ' The reader is closed before Kill because a file held open by a StreamReader
                ' cannot be deleted. Deleting the file afterwards means this fallback reads it
                ' only once.
                sr.Close()
                Kill(szFile)
            End If
        End If

        ' This second fallback runs when neither the INI keys nor the file supplied a name, and it
        ' fills both fields from whatever GetOwnerData returns for the User and Organization
        ' kinds.
        If EncoderState.OwnerName = "" And EncoderState.OwnerOrganization = "" Then
            Dim wo As New WinOwnervb()
            EncoderState.OwnerName = wo.GetOwnerData(WinOwnervb.OwnerDataType_Enum.User)
            EncoderState.OwnerOrganization = wo.GetOwnerData(WinOwnervb.OwnerDataType_Enum.Organization)
        End If

        sz3 = StringTable.DecodeString(52227)
        AppSettings.BackgroundRed = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52242)
        AppSettings.BackgroundGreen = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52261)
        AppSettings.BackgroundBlue = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' The background color follows the same rule as the other triples: any component outside 0
        ' to 255 leaves BackgroundColor as it was.
        AppSettings.BackgroundColor = Color.FromArgb(AppSettings.BackgroundRed, AppSettings.BackgroundGreen, AppSettings.BackgroundBlue)

        sz3 = StringTable.DecodeString(52278)
        AppSettings.ViewOption1 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52291)
        AppSettings.ViewOption2 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52304)
        AppSettings.ViewOption3 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52317)
        AppSettings.ViewOption4 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52330)
        AppSettings.ViewOption5 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52341)
        AppSettings2.RetryCount = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52346)
        AppSettings2.TimeoutSeconds = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52351)
        AppSettings2.MaxItems = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52356)
        AppSettings2.FooterText = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52373)
        GeneralSettings.ThemeName = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' ProfileName is always rebuilt from InstallFolder and ThemeName. An empty ThemeName leaves a
        ' path that ends with the decoded part in the middle.
        GeneralSettings.ProfileName = EncoderState.InstallFolder & StringTable.DecodeString(52382) & GeneralSettings.ThemeName

        sz3 = StringTable.DecodeString(52429)
        EncoderState.Text72 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52440)
        EncoderState.Text74 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52451)
        EncoderState.Text75 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52462)
        EncoderState.Text76 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52473)
        EncoderState.Text77 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52484)
        EncoderState.Text78 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52495)
        EncoderState.Text79 = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52506)
        ' CByte accepts only 0 to 255. A larger or negative number overflows and, under Resume
        ' Next, leaves ByteCode03 unchanged. For example, 256 keeps the old value while 255 is
        ' stored.
        EncoderState.ByteCode03 = CByte(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52513)
        AppSettings.ViewOption6 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52522)
        AppSettings.ViewFlag = CByte(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52529)
        RuntimeOptions.Priority = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52536)
        EncoderState.ImageSaveFolder = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        ' Each of the five output folders below is replaced by a path under _documentsPath when
        ' its stored value equals the marker decoded from 21039, each with its own decoded folder
        ' suffix. Any other text is kept as the folder path.
        If EncoderState.ImageSaveFolder = StringTable.DecodeString(21039) Then EncoderState.ImageSaveFolder = _documentsPath & StringTable.DecodeString(48661)

        sz3 = StringTable.DecodeString(52555)
        EncoderState.PdfOutputFolder = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.PdfOutputFolder = StringTable.DecodeString(21039) Then EncoderState.PdfOutputFolder = _documentsPath & StringTable.DecodeString(48879)

        sz3 = StringTable.DecodeString(52570)
        EncoderState.LayerFolder = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.LayerFolder = StringTable.DecodeString(21039) Then EncoderState.LayerFolder = _documentsPath & StringTable.DecodeString(48989)

        sz3 = StringTable.DecodeString(52589)
        RunFlags.MacroPath = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If RunFlags.MacroPath = StringTable.DecodeString(21039) Then RunFlags.MacroPath = _documentsPath & StringTable.DecodeString(48728)

        sz3 = StringTable.DecodeString(52612)
        EncoderState.GoogleEarthFolder = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        If EncoderState.GoogleEarthFolder = StringTable.DecodeString(21039) Then EncoderState.GoogleEarthFolder = _documentsPath & StringTable.DecodeString(49071)

        sz3 = StringTable.DecodeString(52625)
        EncoderState.ReportFormat = CInt(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52634)
        EncoderState.Short81 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52645)
        EncoderState.Short82 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52656)
        ' The report include flags are Short values stored as read, with no limit to 0 or 1.
        EncoderState.ReportIncludeAmplitude = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52667)
        EncoderState.ReportIncludeTravelTime = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52678)
        EncoderState.ReportIncludeDepth = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52689)
        EncoderState.ReportIncludeThickness = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52704)
        EncoderState.Short87 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52717)
        EncoderState.ReportIncludeTimeInterval = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52730)
        EncoderState.ReportIncludeMinMax = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52741)
        EncoderState.ReportIncludeLatLon = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52750)
        EncoderState.ReportIncludeXY = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52759)
        EncoderState.Short92 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))
        sz3 = StringTable.DecodeString(52770)
        EncoderState.ReportIncludeDistance = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52783)
        ' Factor27 and Factor28 pass through szValue before CSng, which parses with the current
        ' culture like the other CSng reads.
        szValue = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        EncoderState.Factor27 = CSng(szValue)

        sz3 = StringTable.DecodeString(52794)
        szValue = CStr(IniFile.ReadIniString(sz2, sz3, "", sz1))
        EncoderState.Factor28 = CSng(szValue)

        sz3 = StringTable.DecodeString(52803)
        EncoderState.Short79 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

        sz3 = StringTable.DecodeString(52810)
        ' Short79 and Short80 are read last, after the owner and folder fallbacks, so a failed
        ' conversion here leaves every earlier field untouched.
        EncoderState.Short80 = CShort(IniFile.ReadIniString(sz2, sz3, "", sz1))

    End Sub


End Class
End Namespace
