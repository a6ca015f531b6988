' Lets the user pick, preview, run, import, delete or create text macros kept as .Mac files in
' RunFlags.MacroPath. Loading the dialog fills ListBox1, and selecting a name reads that file line
' by line into ListBox2 while each line goes through ParseMacroLine, which extracts the command
' name and hands the parameters to a Run...Step helper. Each helper stores the parsed values in
' shared RunFlags or EncoderState fields, then either adds a summary line to ListBox3 or calls a
' processing form, depending on DoAll. The parser and helpers share the current line and index
' fields (str, SC, SoC, EoF) instead of taking arguments, so a reader must set str and EoF before
' each ParseMacroLine call. OK relies on MacroLen and NLines left by the last preview, so a macro
' must have been selected before it is run. Most display text is obtained by setting
' StatusMessages.StatusText to a key, calling Show2 and reading Value2.
Imports System.IO
Imports System.Globalization
Imports App

Namespace PelmeLin
''' <summary>
''' Lists the .Mac macros in RunFlags.MacroPath. ReadMacroLine previews a macro's steps in ListBox3
''' through ParseMacroLine with DoAll True. OK runs the same parser with DoAll False, so each step calls
''' its module instead.
''' </summary>
Public Class dlgOpenMacro
    ''' <summary>
    ''' Full path of the selected macro, built by the ListBox1 selection handler and read by the
    ''' preview, the run, delete and the edit handler; it is not cleared when the list is emptied.
    ''' </summary>
    Dim fac As String
    Dim Fi As Long
    Dim HF As Integer
    Dim acommand As Short
    Dim NrCommands As Integer = 10
    Dim fileline As String
    ''' <summary>
    ''' Count of lines processed. The value 0 marks the header line for ParseMacroLine. Shared between
    ''' preview and run.
    ''' </summary>
    Dim EoF As Short = 0
    ''' <summary>
    ''' Current macro line; the parser and every Run...Step helper read it by character index rather
    ''' than receiving it as an argument.
    ''' </summary>
    Dim str As String
    ''' <summary>
    ''' Index where the command name starts (the opening quote); the parser moves it to the ")"
    ''' after the name so the step helpers begin reading parameters at SC + 1.
    ''' </summary>
    Dim SC As Short
    ''' <summary>
    ''' End index used by the character loops: the ":" on the header line, the first ")" for command
    ''' lines, and the first ");" once a step helper overwrites it.
    ''' </summary>
    Dim SoC As Short
    ''' <summary>
    ''' Number of lines counted by the last preview, including header, Pause and QUIT lines; OK uses
    ''' it as the pbAll maximum.
    ''' </summary>
    Dim MacroLen As Short
    ''' <summary>
    ''' ListBox2 index of the last line before QUIT that starts with a quote; OK compares its own
    ''' line counter with it to know which step is the last one.
    ''' </summary>
    Dim NLines As Short
    ''' <summary>
    ''' Index of the last line that reads exactly "QUIT"; if a previewed file has none, it keeps
    ''' whatever value it had before (0 initially).
    ''' </summary>
    Dim SEoF As Short
    ''' <summary>
    ''' True while previewing, so steps only describe themselves in ListBox3; False while running,
    ''' so steps call their processing forms.
    ''' </summary>
    Dim DoAll As Boolean = True
    ''' <summary>
    ''' Temporary file that receives a copy of the macro for the preview reader.
    ''' </summary>
    Dim ToM As String
    Dim FrM As String
    ''' <summary>
    ''' Cleared before each step in a run and set to True by RunResamplingStep in either mode.
    ''' </summary>
    Dim DoAb As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' The handler has no Handles clause, so this AddHandler is its only subscription; every
        ' change of selection, including the one populatecomboMAC makes, starts a preview.
        AddHandler ListBox1.SelectedIndexChanged, AddressOf ListBox1_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Appends without clearing, so every caller clears ListBox1 first or names repeat. The
    ''' extension test is case-sensitive, so ".MAC" files are not listed.
    ''' </summary>
    Private Sub populatecomboMAC()

        ' Only RunFlags.MacroPath itself is scanned; GetFiles without a pattern returns every file
        ' there and the extension test below filters them.
        Dim dir As New IO.DirectoryInfo(RunFlags.MacroPath)
        Dim files() As System.IO.FileInfo

        files = dir.GetFiles

        Dim filefull As String
        Dim filel As String
        Dim inx As Integer

        For inx = 0 To files.GetUpperBound(0)
            If System.IO.Path.GetExtension(files(inx).Name) = ".Mac" Then
                filefull = files(inx).Name
                ' Replace strips every ".Mac" in the name, so "scan.Mac" is listed as "scan"; the
                ' selection handler appends ".Mac" again to rebuild the path.
                filel = filefull.Replace(".Mac", "")

                Dim li As Integer

                ' Items are added in the order GetFiles returns them; no sorting is done here.
                li = ListBox1.Items.Add(filel)

            End If
        Next

        ' After a clear SelectedIndex is -1, so setting 0 raises SelectedIndexChanged and previews
        ' the first macro straight away; on an empty folder nothing is selected and the preview
        ' lists stay empty.
        If ListBox1.Items.Count >= 1 Then
            ListBox1.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Wired in New. Takes the chosen macro file from the macro folder and previews its steps.
    ''' </summary>
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Clearing ListBox1 leaves no selection, and this guard stops a preview from being built
        ' for it.
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ' Example: item "scan" with MacroPath "folder" gives "folder\scan.Mac".
        fac = RunFlags.MacroPath + "\" + CStr(ListBox1.SelectedItem) + ".Mac"
        ListBox2.Items.Clear()
        ListBox3.Items.Clear()
        ' The preview counts lines from 0 so that ParseMacroLine treats the first line as the
        ' header.
        EoF = 0
        ReadMacroLine()
    End Sub
    ''' <summary>
    ''' Preview pass. Every line of fac goes through ParseMacroLine with DoAll True, so steps only add text
    ''' to ListBox3, and each raw line is put in ListBox2. EoF is not reset here. It must be 0 on
    ''' entry so the first line is taken as the header and MacroLen equals the line count.
    ''' </summary>
    Private Sub ReadMacroLine()

        DoAll = True
        HF = FreeFile()
        Dim spaces As String = Space(4)
        Dim fsize As Short = 0

        Dim alp As String
        ' GetTempFileName creates a new empty temp file, and FileCopy then overwrites it with the
        ' macro, so the reader below holds ToM open, not fac.
        ToM = System.IO.Path.GetTempFileName
        FileCopy(fac, ToM)
        Dim ql As Short
        Dim objReader As New System.IO.StreamReader(ToM)
        str = ""
        ' Peek returns -1 at the end of the stream, so a trailing line without a line break is
        ' still read.
        Do While objReader.Peek() <> -1
            str = objReader.ReadLine()
            ' ParseMacroLine runs before EoF is incremented, so during the call EoF is the
            ' zero-based number of the line in str.
            ParseMacroLine()
            Dim yi As Integer
            ' The raw line is stored at the same index EoF had during parsing, which lets the
            ' scans below and OK treat ListBox2 indexes as line numbers.
            yi = ListBox2.Items.Add(str)
            EoF = EoF + 1
        Loop
        NLines = 0
        For ql = 0 To ListBox2.Items.Count - 1
            alp = ListBox2.Items(ql)
            ' Only an exact, case-sensitive "QUIT" matches; with several such lines the last one
            ' wins because the loop keeps overwriting SEoF.
            If alp = "QUIT" Then
                SEoF = ql
            End If
        Next
        ' Walks back from the line before QUIT to the nearest line whose first character is a
        ' quote. Example: header 0, "fill)5); at 1, "jump)... at 2, QUIT at 3 gives SEoF 3 and
        ' NLines 2. With SEoF 0 the loop runs from -1 down to 0, which is zero passes, and NLines
        ' stays 0.
        For ql = SEoF - 1 To 0 Step -1
            alp = ListBox2.Items(ql)
            If alp.Contains(Chr(34)) Then
                If alp.IndexOf(Chr(34)) = 0 Then
                    NLines = ql
                    Exit For
                End If
            End If
        Next
        objReader.Close()
        ' EoF started at 0 and was incremented once per line, so MacroLen is the total line count;
        ' a four-line file gives 4.
        MacroLen = EoF

    End Sub
    ''' <summary>
    ''' Shared parser for preview and run. The line in str has the form quote, command name, ")",
    ''' parameters, ");". Example: for "fill)5);" with the quote at index 0, the name runs from
    ''' index 1 up to the ")" at 5. SC then moves to 5, and RunStackStep reads "5" between index 6 and
    ''' the ");" at 7. DoAll decides whether a step adds a preview line or calls its module.
    ''' </summary>
    Private Sub ParseMacroLine()

        Dim co As Short
        Dim acom As Char
        Dim position As Boolean = False
        Dim sp As String
        ' The header line dispatches no step; only SC, SoC and sp are set from the text between
        ' the first quote and the first ":".
        If EoF = 0 Then
            SC = str.IndexOf(Chr(34))
            SoC = str.IndexOf(":")
            sp = vbNullString
            ' If the closing character comes before the quote or is missing (IndexOf returns -1),
            ' the range is empty and sp stays empty.
            For co = SC + 1 To SoC - 1
                acom = str.Substring(co, 1)
                sp &= acom
            Next co
        Else
            ' Lines containing "Pause" anywhere (case-sensitive) are skipped entirely, both in
            ' preview and when ParseMacroLine is reached during a run.
            If Not str.Contains("Pause") Then
                sp = vbNullString
                SC = str.IndexOf(Chr(34))
                SoC = str.IndexOf(")")
                For co = SC + 1 To SoC - 1
                    acom = str.Substring(co, 1)
                    sp &= acom
                Next co
                ' LCase makes matching case-insensitive, so "Fill)5);" dispatches the same as
                ' "fill)5);".
                If LCase(sp) = "jumpcase" Then
                    Dim Q As Integer
                    ' The list part runs from just after the first ")" to the first ":". Example:
                    ' "jumpcase)a,b:Double);" gives val "a,b", so ProjectFiles becomes {"a","b"}
                    ' and ListBox3 shows "Case Jump" followed by a tabbed "a" and "b".
                    Q = str.IndexOf(")") + 1
                    Dim q1 As Integer
                    q1 = str.IndexOf(":")
                    Dim length As Integer
                    length = q1 - Q
                    Dim val As String
                    val = str.Substring(Q, length)
                    If val <> "" Then
                        ' ProjectFiles is assigned in both preview and run, so previewing a
                        ' jumpcase line already changes AppState.
                        AppState.ProjectFiles = val.Split(",")
                        Dim t35 As Integer = ListBox3.Items.Add("Case Jump")
                        For co = 0 To AppState.ProjectFiles.Length - 1
                            Dim t44 As Integer = ListBox3.Items.Add(vbTab + AppState.ProjectFiles(co))
                        Next
                    End If
                    If val = "" Then
                        Dim t12 As Integer = ListBox3.Items.Add(vbTab + "Menu")
                    End If
                    ' The second part runs from after the first ":" to the first ");"; in the
                    ' example above it is "Double", which copies ActiveLayer into ExportPath and
                    ' lists that path.
                    Q = str.IndexOf(":") + 1
                    q1 = str.IndexOf(");")
                    length = q1 - Q
                    val = str.Substring(Q, length)
                    If val = "Double" Then
                        AppState.ExportPath = AppState.ActiveLayer
                        Dim t19 As Integer = ListBox3.Items.Add(vbTab + "Mouse or Keyboard")
                        ListBox3.Items.Add(AppState.ExportPath)
                    End If
                    ' Any other value, including an empty one, is listed verbatim under an "Input
                    ' from" line.
                    If val <> "Double" Then
                        Dim t22 As Integer = ListBox3.Items.Add(vbTab + "Input from")
                        Dim t23 As Integer = ListBox3.Items.Add(val)
                    End If
                    ' jumpcase only writes ListBox3 and AppState in both modes and calls no
                    ' module; returning here also skips the remaining command checks.
                    Exit Sub
                End If
                If LCase(sp) = "whiletrue" Then
                    ' Moving SC to the ")" makes each Run...Step helper read its parameters from
                    ' just after the command name.
                    SC = SoC
                    RunBackgroundStep()
                End If
                ' Each command test is a separate If, and a name that matches none of them
                ' dispatches nothing, so an unknown command line is silently ignored.
                If LCase(sp) = "jumpif" Then
                    SC = SoC
                    RunFilterStep()
                End If
                If LCase(sp) = "jump" Then
                    SC = SoC
                    RunGainStep()
                End If
                If LCase(sp) = "preparebarcode" Then
                    SC = SoC
                    RunDewowStep()
                End If
                If LCase(sp) = "fill" Then
                    SC = SoC
                    RunStackStep()
                End If
                If LCase(sp) = "wait" Then
                    SC = SoC
                    RunLocalPeaksStep()
                End If
                If LCase(sp) = "acquire" Then
                    SC = SoC
                    RunMigrationStep()
                End If
                ' waitall takes no parameters and moves no index; its ListBox3 line is added in
                ' both modes, and only a run also calls dlgSubDC.RunAsMacro.
                If LCase(sp) = "waitall" Then
                    StatusMessages.StatusText = StringTable.DecodeString(17617)
                    StatusMessages.Show2()
                    StatusMessages.PreviousMessage = StatusMessages.Value2
                    Dim tl As Integer = ListBox3.Items.Add(StatusMessages.Value2)
                    If DoAll = False Then
                        lblFun.Text = StatusMessages.PreviousMessage
                        My.Forms.dlgSubDC.RunAsMacro()
                    End If
                End If
                If LCase(sp) = "pipette" Then
                    SC = SoC
                    RunSurfaceStep()
                End If
                ' The command name for resampling is looked up from StringTable and compared after
                ' LCase like the literal names.
                If LCase(sp) = StringTable.DecodeString(17643) Then
                    SC = SoC
                    RunResamplingStep()
                End If
                ' This command also takes no parameters; preview adds one line, and a run hands
                ' over to Envelope.HideAndProcess.
                If LCase(sp) = StringTable.DecodeString(17654) Then
                    StatusMessages.StatusText = StringTable.DecodeString(17661)
                    StatusMessages.Show2()
                    If DoAll = True Then
                        Dim te As Integer = ListBox3.Items.Add(StatusMessages.Value2)
                    End If
                    If DoAll = False Then
                        lblFun.Text = StatusMessages.Value2
                        My.Forms.Envelope.HideAndProcess()
                    End If
                End If
            End If
        End If

    End Sub
    Private Sub RunBackgroundStep()
        Dim sp As String = vbNullString
        ' Parameters run from just after the ")" (SC + 1) to the first ");". Example:
        ' "whiletrue)1,3,0,10);" gives PartialMode 1, Macro_Count 3, LeftTrace 0 and RightTrace
        ' 10.
        SoC = str.IndexOf(");")
        Dim co As Char
        Dim so As Short
        Dim param As String()
        For so = SC + 1 To SoC - 1
            co = str.Substring(so, 1)
            sp &= co
        Next so
        param = sp.Split(","c)
        ' The four fields are required: fewer makes an index beyond the array throw, and CByte
        ' throws for text outside 0 to 255 or not numeric. The RunFlags values are written in
        ' preview too, so previewing overwrites the settings a run uses.
        RunFlags.txt_PartialMode = CByte(param(0))
        RunFlags.Macro_Count = CInt(param(1))
        RunFlags.txt_LeftTrace = CShort(param(2))
        RunFlags.txt_RightTrace = CShort(param(3))
        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(17676)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17691)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            ' PartialMode 1 prefixes the summary with PreviousMessage; any other value shows only
            ' LastMessage and the count.
            If RunFlags.txt_PartialMode = 1 Then
                ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + StatusMessages.LastMessage + StringTable.DecodeString(3773) + CStr(RunFlags.Macro_Count))
            Else
                Dim c1 As Integer = ListBox3.Items.Add(StatusMessages.LastMessage + StringTable.DecodeString(3773) + CStr(RunFlags.Macro_Count))
            End If
        End If
        If DoAll = False Then
            ' In a run, the label shows whatever LastMessage currently holds, since this step sets
            ' it only in the preview branch, then dlgBkGr.MBackG is called.
            lblFun.Text = StatusMessages.LastMessage
            My.Forms.dlgBkGr.MBackG()
        End If
    End Sub

    Private Sub RunFilterStep()
        Dim sp As String = vbNullString
        ' Fields are Style, Width2 and Height2. Example: "jumpif)1,2.5f,3f);" with
        ' UsesDecimalComma False gives Style 1, Width2 2.5 and Height2 3.
        SoC = str.IndexOf(");")
        Dim co As Char
        Dim so As Short
        Dim param As String()
        Dim p As String
        Dim q As String
        For so = SC + 1 To SoC - 1
            co = str.Substring(so, 1)
            sp &= co
        Next so
        param = sp.Split(","c)
        RunFlags.Style = CByte(param(0))
        If Not EncoderState.UsesDecimalComma Then
            p = param(1)
            q = p
            ' When UsesDecimalComma is False, a trailing "f" float suffix is removed before conversion, so
            ' "2.5f" reads as 2.5.
            If p.Contains("f") Then
                ' Replace removes every "f" in the field, not only a trailing one.
                q = p.Replace("f", "")
            End If
            RunFlags.Width2 = CSng(q)
            p = param(2)
            q = p
            If p.Contains("f") Then
                q = p.Replace("f", "")
            End If
            RunFlags.Height2 = CSng(q)
        Else
            ' With UsesDecimalComma True the fields go to CSng unchanged, so an "f" suffix there
            ' makes the conversion throw.
            RunFlags.Width2 = CSng(param(1))
            RunFlags.Height2 = CSng(param(2))
        End If

        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(17811)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17826)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17841)
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17856)
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17871)
            StatusMessages.Show2()
            StatusMessages.Unit = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17886)
            StatusMessages.Show2()
            StatusMessages.Suffix = StatusMessages.Value2
            ' Style picks the leading label: 0 PreviousMessage, 1 LastMessage, 2 Code; any other
            ' value adds no preview line.
            If RunFlags.Style = 0 Then
                Dim bt As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + StatusMessages.Amount + StringTable.DecodeString(17901) + CStr(RunFlags.Width2) + StatusMessages.Suffix + StringTable.DecodeString(17908) + StatusMessages.Unit + StringTable.DecodeString(17901) + CStr(RunFlags.Height2) + StatusMessages.Suffix)
            End If
            If RunFlags.Style = 1 Then
                Dim ck As Integer = ListBox3.Items.Add(StatusMessages.LastMessage + StringTable.DecodeString(3773) + StatusMessages.Amount + StringTable.DecodeString(17901) + CStr(RunFlags.Width2) + StatusMessages.Suffix + StringTable.DecodeString(17908) + StatusMessages.Unit + StringTable.DecodeString(17901) + CStr(RunFlags.Height2) + StatusMessages.Suffix)
            End If
            If RunFlags.Style = 2 Then
                ListBox3.Items.Add(StatusMessages.Code + StringTable.DecodeString(3773) + StatusMessages.Amount + StringTable.DecodeString(17901) + CStr(RunFlags.Width2) + StatusMessages.Suffix + StringTable.DecodeString(17908) + StatusMessages.Unit + StringTable.DecodeString(17901) + CStr(RunFlags.Height2) + StatusMessages.Suffix)
            End If
        End If
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(17913)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.PreviousMessage
            ' The filter form is called only after Style, Width2 and Height2 have been stored in
            ' RunFlags above.
            My.Forms.dlgFilters.FMacro()
        End If
    End Sub

    Private Sub RunGainStep()
        Dim sp As String = vbNullString
        SoC = str.IndexOf(");")
        Dim c As Char
        Dim so As Short
        Dim k As Short
        Dim par As String()
        Dim vals As String()
        Dim p As String
        Dim q As String
        For so = SC + 1 To SoC - 1
            c = str.Substring(so, 1)
            sp &= c
        Next so
        par = sp.Split(","c)
        ' The first three fields are the function index, the point count and a factor; the factor
        ' goes to CSng without the "f" stripping used for the per-point values.
        RunFlags.GainFunctionIndex = CByte(par(0))
        RunFlags.SelectedGainPoints = CByte(par(1))
        RunFlags.GainFactor = CSng(par(2))
        ' ReDim x(n) gives n+1 elements, so Factors10(1) exists whenever SelectedGainPoints is at
        ' least 1, as modes 0 to 2 below require. The line needs 3 + SelectedGainPoints fields.
        ' Example: "jump)4,2,1.0,0.5f,1.5f);" gives SelectedGainPoints 2 and Factors10 {0.5, 1.5, 0}.
        ReDim EncoderState.Factors10(RunFlags.SelectedGainPoints)
        ReDim vals(RunFlags.SelectedGainPoints)
        ' Point values start at field index 3, so with SelectedGainPoints 0 no values are read and
        ' Factors10 has a single element.
        For so = 0 To RunFlags.SelectedGainPoints - 1
            k = so + 3
            vals(so) = par(k)
        Next
        If Not EncoderState.UsesDecimalComma Then
            For so = 0 To RunFlags.SelectedGainPoints - 1
                p = vals(so)
                q = p
                If p.Contains("f") Then
                    q = p.Replace("f", "")
                End If
                EncoderState.Factors10(so) = CSng(q)
            Next
        Else
            For so = 0 To RunFlags.SelectedGainPoints - 1
                q = vals(so)
                EncoderState.Factors10(so) = CSng(q)
            Next
        End If

        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(17928)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17943)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17958)
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17973)
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(17988)
            StatusMessages.Show2()
            StatusMessages.Unit = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18003)
            StatusMessages.Show2()
            StatusMessages.Suffix = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18018)
            StatusMessages.Show2()
            StatusMessages.ChannelLabel = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18033)
            StatusMessages.Show2()
            StatusMessages.ChannelUnit = StatusMessages.Value2
            ' Modes 0 to 2 differ only in the leading label and show the first two factors; mode 3
            ' shows GainFactor instead; mode 4 lists every factor numbered from 1, e.g. "1 ...
            ' 0.5" and "2 ... 1.5" for the example above. Other modes add no preview line.
            If RunFlags.GainFunctionIndex = 0 Then
                Dim cc As Integer = ListBox3.Items.Add(StatusMessages.LastMessage + StringTable.DecodeString(3773) + StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + StatusMessages.ChannelLabel + StringTable.DecodeString(18048) + CStr(EncoderState.Factors10(0)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit + StringTable.DecodeString(3773) + StatusMessages.ChannelLabel + StringTable.DecodeString(18059) + CStr(EncoderState.Factors10(1)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit)
            End If
            If RunFlags.GainFunctionIndex = 1 Then
                Dim df As Integer = ListBox3.Items.Add(StatusMessages.Code + StringTable.DecodeString(3773) + StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + StatusMessages.ChannelLabel + StringTable.DecodeString(18048) + CStr(EncoderState.Factors10(0)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit + StringTable.DecodeString(3773) + StatusMessages.ChannelLabel + StringTable.DecodeString(18059) + CStr(EncoderState.Factors10(1)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit)
            End If
            If RunFlags.GainFunctionIndex = 2 Then
                Dim ec As Integer = ListBox3.Items.Add(StatusMessages.Amount + StringTable.DecodeString(3773) + StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + StatusMessages.ChannelLabel + StringTable.DecodeString(18048) + CStr(EncoderState.Factors10(0)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit + StringTable.DecodeString(3773) + StatusMessages.ChannelLabel + StringTable.DecodeString(18059) + CStr(EncoderState.Factors10(1)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit)
            End If
            If RunFlags.GainFunctionIndex = 3 Then
                StatusMessages.StatusText = StringTable.DecodeString(18070)
                StatusMessages.Show2()
                StatusMessages.FactorText = StatusMessages.Value2
                StatusMessages.StatusText = StringTable.DecodeString(18085)
                StatusMessages.Show2()
                StatusMessages.FactorUnit = StatusMessages.Value2
                Dim es As Integer = ListBox3.Items.Add(StatusMessages.Unit + StringTable.DecodeString(3773) + StatusMessages.PreviousMessage + StatusMessages.FactorText + StringTable.DecodeString(17901) + CStr(RunFlags.GainFactor) + StringTable.DecodeString(3773) + StatusMessages.FactorUnit)
            End If
            If RunFlags.GainFunctionIndex = 4 Then
                StatusMessages.StatusText = StringTable.DecodeString(18100)
                StatusMessages.Show2()
                StatusMessages.CountText = StatusMessages.Value2
                Dim ff As Integer = ListBox3.Items.Add(StatusMessages.Suffix + StringTable.DecodeString(3773) + StatusMessages.PreviousMessage + StringTable.DecodeString(3768) + CStr(RunFlags.SelectedGainPoints) + StringTable.DecodeString(3773) + StatusMessages.CountText)
                For so = 0 To RunFlags.SelectedGainPoints - 1
                    Dim fw As Integer = ListBox3.Items.Add(StatusMessages.ChannelLabel + StringTable.DecodeString(3773) + CStr(so + 1) + StringTable.DecodeString(18115) + CStr(EncoderState.Factors10(so)) + StringTable.DecodeString(3773) + StatusMessages.ChannelUnit)
                Next
            End If
        End If
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(17928)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.PreviousMessage
            ' dlgGain.MGain is called after RunFlags and Factors10 have been filled for this line.
            My.Forms.dlgGain.MGain()
        End If

    End Sub

    Private Sub RunDewowStep()
        Dim sp As String = vbNullString
        ' The whole parameter text is one value. Example: "preparebarcode)0.8f);" with
        ' UsesDecimalComma False gives Dewow_Window 0.8.
        SoC = str.IndexOf(");")
        Dim c As Char
        Dim so As Short
        Dim p As String
        Dim q As String
        For so = SC + 1 To SoC - 1
            c = str.Substring(so, 1)
            sp &= c
        Next so
        If Not EncoderState.UsesDecimalComma Then
            p = sp
            q = sp
            If p.Contains("f") Then
                q = p.Replace("f", "")
            End If
            RunFlags.Dewow_Window = CSng(q)
        Else
            RunFlags.Dewow_Window = CSng(sp)
        End If

        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(18122)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18137)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            Dim aw As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(18152) + StatusMessages.LastMessage + StringTable.DecodeString(17901) + CStr(RunFlags.Dewow_Window) + StringTable.DecodeString(18157))
        End If
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(18122)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.LastMessage
            ' In a run the label shows the text for the dewow key before dlgSMean.MDewow is
            ' called.
            My.Forms.dlgSMean.MDewow()
        End If

    End Sub

    Private Sub RunStackStep()
        Dim sp As String = vbNullString
        SoC = str.IndexOf(");")
        Dim c As Char
        Dim so As Short
        For so = SC + 1 To SoC - 1
            c = str.Substring(so, 1)
            sp &= c
        Next so
        ' CShort rounds fractional text to even, so "2.5" gives 2, and throws for values outside
        ' -32768 to 32767 or non-numeric text.
        RunFlags.MacroStackCount = CShort(sp)
        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(18164)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18179)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            Dim ak As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + StatusMessages.LastMessage + StringTable.DecodeString(17901) + CStr(RunFlags.MacroStackCount))
        End If
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(18164)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.PreviousMessage
            ' dlgStack.MStack is called after MacroStackCount has been stored.
            My.Forms.dlgStack.MStack()
        End If
    End Sub

    Private Sub RunLocalPeaksStep()
        Dim sp As String = vbNullString
        SoC = str.IndexOf(");")
        Dim c As Char
        Dim so As Short
        Dim par As String()
        For so = SC + 1 To SoC - 1
            c = str.Substring(so, 1)
            sp &= c
        Next so
        ' Seven fields are required. Example: "wait)1,-50,50,3,20,4,0);" gives bAmplLocalMinMax 1,
        ' AmplMinLocalMinMax -50, AmplMaxLocalMinMax 50, TraceNumber 3, TraceLength 20,
        ' RangeLocalMinMax 4 and iChopLocalMinMax 0.
        par = sp.Split(","c)
        RunFlags.bAmplLocalMinMax = CByte(par(0))
        RunFlags.AmplMinLocalMinMax = CShort(par(1))
        RunFlags.AmplMaxLocalMinMax = CShort(par(2))
        ' The CByte fields accept only 0 to 255, so a negative trace number or length throws; only
        ' the two amplitude bounds may be negative.
        RunFlags.TraceNumber = CByte(par(3))
        RunFlags.TraceLength = CByte(par(4))
        RunFlags.RangeLocalMinMax = CByte(par(5))
        RunFlags.iChopLocalMinMax = CByte(par(6))
        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(18194)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            ' This title line is added in preview for every iChopLocalMinMax value; the detail
            ' line below is added only for 0, 1 or 2.
            Dim c1 As Integer = ListBox3.Items.Add(StatusMessages.SelectedFolderDescription)
            StatusMessages.StatusText = StringTable.DecodeString(18209)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18224)
            StatusMessages.Show2()
            StatusMessages.Code = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(18239)
            StatusMessages.Show2()
            StatusMessages.Amount = StatusMessages.Value2 + StringTable.DecodeString(18909)
            If RunFlags.iChopLocalMinMax = 0 Then
                StatusMessages.StatusText = StringTable.DecodeString(18254)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(17908) + StatusMessages.LastMessage + CStr(RunFlags.TraceNumber) + StringTable.DecodeString(17908) + StatusMessages.Code + CStr(RunFlags.TraceLength) + StringTable.DecodeString(18269) + StatusMessages.Amount + CStr(RunFlags.RangeLocalMinMax))
            End If
            If RunFlags.iChopLocalMinMax = 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(18276)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                Dim bt As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(17908) + StatusMessages.LastMessage + CStr(RunFlags.TraceNumber) + StringTable.DecodeString(17908) + StatusMessages.Code + CStr(RunFlags.TraceLength) + StringTable.DecodeString(18269) + StatusMessages.Amount + CStr(RunFlags.RangeLocalMinMax))
            End If
            If RunFlags.iChopLocalMinMax = 2 Then
                StatusMessages.StatusText = StringTable.DecodeString(18291)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(17908) + StatusMessages.LastMessage + CStr(RunFlags.TraceNumber) + StringTable.DecodeString(17908) + StatusMessages.Code + CStr(RunFlags.TraceLength) + StringTable.DecodeString(18269) + StatusMessages.Amount + CStr(RunFlags.RangeLocalMinMax))
            End If
        End If
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(18194)
            StatusMessages.Show2()
            StatusMessages.SelectedFolderDescription = StatusMessages.Value2
            lblFun.Text = StatusMessages.SelectedFolderDescription
            ' LocalPeaks.LoadSettings is the module call for this step in a run.
            My.Forms.LocalPeaks.LoadSettings()
        End If
    End Sub

    Private Sub RunMigrationStep()

        Dim i As Short
        Dim sp As String = vbNullString
        SoC = str.IndexOf(");")
        Dim co As Char
        Dim so As Short
        For so = SC + 1 To SoC - 1
            co = str.Substring(so, 1)
            sp &= co
        Next so
        Dim param As String()
        ' Fields are MigrationExpect, MigrationAperture and MigrationGain; each loop pass converts
        ' one of them.
        param = sp.Split(","c)
        If Not EncoderState.UsesDecimalComma Then
            For i = 0 To 2
                If i = 0 Then
                    Dim p As String = param(0)
                    Dim q As String = param(0)
                    If p.Contains("f") Then
                        q = p.Replace("f", "")
                    End If
                    RunFlags.MigrationExpect = CSng(q)
                ElseIf i = 1 Then
                    Dim p As String = param(1)
                    Dim q As String = param(1)
                    If p.Contains("f") Then
                        q = p.Replace("f", "")
                    End If
                    ' Going through CSng first lets "12.5f" become 12.5, which CShort then rounds
                    ' to even, giving 12.
                    RunFlags.MigrationAperture = CShort(CSng(q))
                ElseIf i = 2 Then
                    Dim p As String = param(2)
                    Dim q As String = param(2)
                    If p.Contains("f") Then
                        q = p.Replace("f", "")
                    End If
                    RunFlags.MigrationGain = CShort(CSng(q))
                End If
            Next
        Else
            RunFlags.MigrationExpect = CSng(param(0))
            ' Here CShort converts the raw field directly, with no "f" stripping.
            RunFlags.MigrationAperture = CShort(param(1))
            RunFlags.MigrationGain = CShort(param(2))
        End If

        If DoAll = True Then
            StatusMessages.StatusText = StringTable.DecodeString(18306)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            StatusMessages.StatusText = StringTable.DecodeString(13554)
            StatusMessages.Show2()
            StatusMessages.LastMessage = StatusMessages.Value2
            ' The preview line shows only MigrationExpect; aperture and gain are stored but not
            ' listed.
            Dim bj As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(18321) + StatusMessages.LastMessage + StringTable.DecodeString(17901) + CStr(RunFlags.MigrationExpect))
        End If
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(18306)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.PreviousMessage
            ' Migration.ResetAndRun is called after the three RunFlags values have been stored.
            My.Forms.Migration.ResetAndRun()
        End If

    End Sub

    Private Sub RunSurfaceStep()
        ' Without a MainForm in ActiveScanForm the step returns before parsing, so it adds no preview line
        ' either.
        If Not (TypeOf EncoderState.ActiveScanForm Is MainForm) Then Exit Sub
        Dim mForm As MainForm = CType(EncoderState.ActiveScanForm, MainForm)
        Dim sp As String = vbNullString
        SoC = str.IndexOf(");")
        Dim c As Char
        Dim so As Short
        Dim f As String()
        For so = SC + 1 To SoC - 1
            c = str.Substring(so, 1)
            sp &= c
        Next so
        ' The first field selects the mode: 0 uses no further field, 1 reads the scan width from
        ' the second. Any other value neither lists nor runs anything.
        f = sp.Split(","c)
        If CDbl(f(0)) = 0 Then
            StatusMessages.StatusText = StringTable.DecodeString(18328)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            ' lblFun is updated in both preview and run for this step, unlike most other steps.
            lblFun.Text = StatusMessages.PreviousMessage
            If DoAll = True Then
                Dim aq As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage)
            End If
            If DoAll = False Then
                My.Forms.dlgSurface.MAstat()
                ' After the module runs, the main form's range labels are reset to 0 and SampleCount.
                mForm.lblStart.Text = 0
                mForm.lblEnd.Text = EncoderState.SampleCount
            End If
        End If
        If CDbl(f(0)) = 1 Then
            StatusMessages.StatusText = StringTable.DecodeString(18343)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.PreviousMessage
            ' Example: "pipette)1,2.5f);" with UsesDecimalComma False gives dWideScan 2.5.
            If Not EncoderState.UsesDecimalComma Then
                Dim p As String = f(1)
                Dim q As String = f(1)
                If p.Contains("f") Then
                    q = p.Replace("f", "")
                End If
                RunFlags.dWideScan = CSng(q)
            Else
                RunFlags.dWideScan = CSng(f(1))
            End If
            If DoAll = True Then
                StatusMessages.StatusText = StringTable.DecodeString(18358)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = StringTable.DecodeString(18343)
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                Dim bp As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(17908) + StatusMessages.LastMessage + StringTable.DecodeString(18373) + CStr(RunFlags.dWideScan) + StringTable.DecodeString(18157))
            End If

            If DoAll = False Then
                ' In mode 1 a run calls dlgSurfMan.RefreshSample, while mode 0 calls
                ' dlgSurface.MAstat.
                My.Forms.dlgSurfMan.RefreshSample()
                mForm.lblStart.Text = 0
                mForm.lblEnd.Text = EncoderState.SampleCount
            End If
        End If
    End Sub

    Private Sub rlgOpenMacro_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The dialog title is looked up with the key "dlgOpenMacro".
        StatusMessages.StatusText = "dlgOpenMacro"
        StatusMessages.Show2()
        '将对话框Title根据标签获取语言
        Me.Text = StatusMessages.Value2
        ' Replaces the text of tagged controls with their translated labels.
        Icon_title_SetTag()
        Me.OK_Button.Enabled = True
        ' populatecomboMAC appends, so all three lists are emptied first to avoid repeated names.
        Me.ListBox1.Items.Clear()
        Me.ListBox2.Items.Clear()
        Me.ListBox3.Items.Clear()
        ' Both progress bars start on a 0 to 1 range; OK widens pbAll to MacroLen when a run
        ' starts.
        Me.pbAll.Maximum = 1
        Me.pbAll.Minimum = 0
        Me.pbAll.Value = 0
        Me.pbFunction.Maximum = 1
        Me.pbFunction.Minimum = 0
        Me.pbFunction.Value = 0
        ' Sets en-US, whose decimal separator is a period, as the application's default thread
        ' culture.
        Dim usCulture As New CultureInfo("en-US")     'en-US
        CultureInfo.DefaultThreadCurrentCulture = usCulture      'usCulture


        ' If the folder holds any macro, this selects the first one, which triggers its preview
        ' and sets MacroLen and NLines before OK can be used.
        populatecomboMAC()

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Any error in a step makes execution continue with the next statement, so a bad line does
        ' not end the run.
        On Error Resume Next
        Dim mForm As MainForm
        Dim i As Int16
        ' Without a MainForm in ActiveScanForm the click does nothing.
        If TypeOf EncoderState.ActiveScanForm Is MainForm Then
            mForm = CType(EncoderState.ActiveScanForm, MainForm)
            ' The run reads fac directly, not the temp copy made for the preview.
            Dim objReader As New System.IO.StreamReader(fac)
            ' The shared run flags are reset before each run, so a cancel or SuppressResult left
            ' from an earlier run does not stop this one.
            RunFlags.CancelRequested = False
            RunFlags.SuppressResult = False
            OK_Button.Enabled = False
            RunFlags.IsInteractive = True
            EncoderState.Flag34 = False
            RunFlags.Aborted = False

            ' pbAll gets MacroLen from the last preview.
            Me.pbAll.Maximum = MacroLen
            Me.pbAll.Minimum = 0
            Me.pbAll.Value = 0
            str = ""
            ' EoF restarts at 0 so the counter matches the preview's line indexes used for NLines.
            EoF = 0
            DoAll = False

            Do While objReader.Peek() <> -1

                str = objReader.ReadLine()

                If Not str.Contains("Pause") Then
                    ' NLines is a raw ListBox2 index, and EoF counts every line as the preview
                    ' does. SuppressResult is set before the last quoted step ahead of QUIT runs,
                    ' so that step sees it, and the check below ends the loop right after it.
                    If EoF = NLines Then
                        ' If the preview found no quoted line before QUIT, NLines is 0, so this is
                        ' set on the header line itself and the run stops after it without any
                        ' step.
                        RunFlags.SuppressResult = True
                    End If
                    Me.pbAll.Value = i

                    ' Each step resets pbFunction to the range 0 to TotalTraceCount before it runs.
                    Me.pbFunction.Maximum = EncoderState.TotalTraceCount
                    Me.pbFunction.Minimum = 0
                    Me.pbFunction.Value = 0

                    ' Lines that do not start with a quote, such as the header, are not run.
                    If str.IndexOf(Chr(34)) = 0 Then
                        DoAll = False
                        DoAb = False
                        ParseMacroLine()
                        ' DoEvents lets the dialog repaint and process clicks such as Cancel
                        ' between steps.
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    EoF = EoF + 1
                Else
                    ' Pause lines are counted so the indexes stay aligned with the preview, but
                    ' nothing runs for them.
                    EoF = EoF + 1
                End If

                If RunFlags.SuppressResult = True Then
                    Exit Do
                End If

            Loop

            objReader.Close()
            objReader = Nothing
            RunFlags.IsInteractive = False
            OK_Button.Enabled = True

            ' The dialog closes after the run ends, whether through the last step or the end of
            ' the file.
            Me.Close()

        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        ' Sets the shared cancel flag, which OK clears at the start of each run; this handler does
        ' not close the dialog.
        RunFlags.CancelRequested = True
        System.Windows.Forms.Application.DoEvents()
        OK_Button.Enabled = True

    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' Any error jumps to the label at the end of the method, leaving the lists as they were.
        On Error GoTo 1
        If System.IO.File.Exists(fac) Then
            ' Kill deletes the selected macro file from disk; the lists are then rebuilt from the
            ' folder.
            Kill(fac)
            ListBox1.Items.Clear()
            ListBox2.Items.Clear()
            ListBox3.Items.Clear()
            populatecomboMAC()
            ' populatecomboMAC already selects index 0 when items exist, so this assignment keeps
            ' the same selection and starts no second preview.
            If ListBox1.Items.Count > 0 Then
                ListBox1.SelectedIndex = 0
            End If
        End If
1:
    End Sub
    Private Sub EditVisu(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Any error opening the editor shows the message box below instead.
        On Error GoTo EditVisu
        If System.IO.File.Exists(fac) Then
            ' The editor opens modally, but only when the selected file still exists.
            My.Forms.dlgEditText.ShowDialog()
        End If
        Exit Sub
EditVisu:
        MsgBox("Macro not recognized!")

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Empties the main window's macro list before asking it to create a new macro, then closes
        ' this dialog.
        My.Forms.MDIParent1.lstMacro.Items.Clear()
        My.Forms.MDIParent1.Call_CreateMacro()
        Me.Close()
        System.Windows.Forms.Application.DoEvents()

    End Sub

    Private Sub ListBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox2.SelectedIndexChanged

    End Sub

    Private Sub ListBox3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox3.SelectedIndexChanged

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        OP.Filter = "files (*.Mac) |*.Mac"
        ' Resetting FileName means a cancelled dialog leaves it empty, which the next test treats
        ' as no import.
        OP.FileName = ""
        OP.ShowDialog()
        If OP.FileName <> "" Then
            FrM = OP.FileName
            Dim dest As String
            Dim fn As String
            fn = System.IO.Path.GetFileName(FrM)
            ' An import keeps its file name and lands in RunFlags.MacroPath, the folder
            ' populatecomboMAC lists.
            dest = RunFlags.MacroPath + "\" + fn
            ' With a name clash, OK in the message box replaces the existing file and Cancel
            ' leaves both files and lists unchanged.
            If System.IO.File.Exists(dest) Then
                StatusMessages.StatusText = "Equalfile"
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = "OverwriteFile"
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                If MsgBox(StatusMessages.PreviousMessage + vbCrLf + StatusMessages.LastMessage, vbOKCancel, "") = MsgBoxResult.Ok Then
                    Kill(dest)
                    Call System.IO.File.Copy(FrM, dest)
                    ListBox1.Items.Clear()
                    ListBox2.Items.Clear()
                    ListBox3.Items.Clear()
                    ' After an import the lists are rebuilt and the first macro in the folder is
                    ' selected and previewed, which may not be the imported one.
                    populatecomboMAC()
                Else
                    Exit Sub
                End If
            ElseIf Not System.IO.File.Exists(dest) Then
                System.IO.File.Copy(FrM, dest)
                ListBox1.Items.Clear()
                ListBox2.Items.Clear()
                ListBox3.Items.Clear()
                populatecomboMAC()
            End If
        End If

    End Sub

    Private Sub RunResamplingStep()
        Dim sp As String = vbNullString
        SoC = str.IndexOf(");")
        Dim c As Char
        Dim so As Short
        For so = SC + 1 To SoC - 1
            c = str.Substring(so, 1)
            sp &= c
        Next so
        Dim par As String()
        par = sp.Split(","c)
        ' Val reads only the leading numeric part with a period as decimal separator and returns 0
        ' for non-numeric text, so "x" gives 0 instead of throwing. Example: "2,1,4" gives
        ' Category 2, Subtype 1 and Extra 4.
        RunFlags.Category = Val(par(0))
        RunFlags.Subtype = Val(par(1))
        RunFlags.Extra = Val(par(2))
        If DoAll = True Then
            ' Preview adds one line for Category 0 to 3 and one more for Subtype 0 or 1, so a line
            ' shows up to two entries.
            If RunFlags.Category = 0 Then
                StatusMessages.StatusText = StringTable.DecodeString(17706)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                ListBox3.Items.Add(StatusMessages.PreviousMessage)
            End If
            If RunFlags.Category = 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(17721)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                Dim ar As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage)
            End If
            If RunFlags.Category = 2 Then
                StatusMessages.StatusText = StringTable.DecodeString(17736)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                Dim at As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage)
            End If
            If RunFlags.Category = 3 Then
                StatusMessages.StatusText = StringTable.DecodeString(17751)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                Dim ax As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage)
            End If

            If RunFlags.Subtype = 0 Then
                StatusMessages.StatusText = StringTable.DecodeString(17766)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                Dim bf As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + CStr(RunFlags.Extra))
            End If
            If RunFlags.Subtype = 1 Then
                StatusMessages.StatusText = StringTable.DecodeString(17781)
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                Dim bm As Integer = ListBox3.Items.Add(StatusMessages.PreviousMessage + StringTable.DecodeString(3773) + CStr(RunFlags.Extra))
            End If

        End If
        ' DoAb is set in both preview and run.
        DoAb = True
        If DoAll = False Then
            StatusMessages.StatusText = StringTable.DecodeString(17796)
            StatusMessages.Show2()
            StatusMessages.PreviousMessage = StatusMessages.Value2
            lblFun.Text = StatusMessages.PreviousMessage
            ' Resampling.ResR is called after Category, Subtype and Extra have been stored.
            My.Forms.Resampling.ResR()
        End If

    End Sub

    Private Sub Icon_title_SetTag()
        Dim tagText As String
        Dim ctl As System.Windows.Forms.Control
        ' Only direct child controls of the form are visited; controls inside containers are not
        ' translated here.
        For Each ctl In Me.Controls
            ' Errors inside the loop continue with the next statement, so one failing control does
            ' not stop the others.
            On Error Resume Next
            ' Untagged controls keep their designer text.
            If ctl.Tag = Nothing Then Continue For
            tagText = ctl.Tag
            If tagText = Nothing Then Continue For
            ' Only tags containing a given marker text are used, and the whole tag then serves as
            ' the lookup key for the control's new text.
            If tagText.Contains(StringTable.DecodeString(12845)) Then
                StatusMessages.StatusText = ctl.Tag
                StatusMessages.Show2()
                ctl.Text = StatusMessages.Value2
            End If
        Next
        ' Refresh repaints the form so the translated texts appear at once.
        Me.Refresh()
    End Sub

End Class
End Namespace
