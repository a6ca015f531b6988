' Saves the commands recorded in MDIParent1.lstMacro to a .Mac file, and when it opens it shows a
' readable summary of them in ListBox1. Loading sets the localized captions, picks the first free
' macroN name under RunFlags.MacroPath, then ReadMacro walks every recorded line. ReadMacro takes
' the command name between the first quote and the first ")" and hands the line to a Draw handler
' through the shared strLine field. Each handler cuts out the arguments between m_Idx1 and m_Idx,
' stores the parsed values in RunFlags or EncoderState fields and adds summary lines to ListBox1.
' OK writes the file only when that summary is not empty; Cancel only closes.
Imports App

Namespace PelmeLin
Public Class dlgSaveMacro
    ''' <summary>
    ''' Full path of the macro file. Load sets it to the proposed macroN path, and OK replaces it
    ''' with the path built from TextBox1.
    ''' </summary>
    Private mstrFileName As String
    ''' <summary>
    ''' Proposed bare name, e.g. "macro3". OK puts it back into TextBox1 when the user declines to
    ''' overwrite an existing file.
    ''' </summary>
    Private mstrFileTitle As String
    Private m_SubString As Int16 = 0
    Private m_SubAction As Int16 = 0
    Private m_Boolval As Boolean = True
    Private m_Todo As Int16 = 0
    ''' <summary>
    ''' The recorded line being parsed. ReadMacro sets it before calling a handler, and every
    ''' handler reads it from here rather than taking a parameter.
    ''' </summary>
    Private strLine As String
    ''' <summary>
    ''' m_Idx holds the position of ");" and m_Idx1 the position of the first ")" in strLine. Each
    ''' handler sets both again before use.
    ''' </summary>
    Private m_Idx As Int16
    Private m_Idx1 As Int16

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' The check counts the summary lines in ListBox1, which ReadMacro built from lstMacro when
        ' the dialog loaded.
        If ListBox1.Items.Count <= 0 Then
            MsgBox("No macro commands recorded")
            Me.Close()
            Exit Sub
        End If
        ' The save runs only when ActiveScanForm is a MainForm. Otherwise the click does nothing and the
        ' dialog stays open.
        If (TypeOf EncoderState.ActiveScanForm Is MainForm) Then

            Dim sForm = CType(EncoderState.ActiveScanForm, MainForm)

            ' The typed name is trimmed and given the .Mac extension, so typing " run1 " gives
            ' MacroPath\run1.Mac.
            Dim totpath2 As String = RunFlags.MacroPath + "\" + Trim(TextBox1.Text) & ".Mac"
            ' For an existing file, two localized messages are fetched through StatusMessages and
            ' joined in an OK/Cancel prompt. OK deletes the old file before writing. Cancel
            ' restores the proposed name and leaves the dialog open without saving.
            If (System.IO.File.Exists(totpath2)) Then
                StatusMessages.StatusText = ""
                StatusMessages.Show2()
                StatusMessages.PreviousMessage = StatusMessages.Value2
                StatusMessages.StatusText = ""
                StatusMessages.Show2()
                StatusMessages.LastMessage = StatusMessages.Value2
                If MsgBox(StatusMessages.PreviousMessage + "" + StatusMessages.LastMessage, vbOKCancel, "") = vbOK Then
                    Kill(totpath2)
                Else
                    TextBox1.Text = mstrFileTitle
                    Exit Sub
                End If
            End If
            mstrFileName = totpath2

            ' OK stays disabled from here on. Load enables it again the next time the dialog
            ' opens.
            OK_Button.Enabled = False


            Dim outputFile As New System.IO.StreamWriter(mstrFileName)
            ' idx1r is the last index of lstMacro. With an empty list it is -1, MyLines becomes a
            ' zero-length array and the loop writes no command lines.
            Dim idx1r As Int16 = My.Forms.MDIParent1.lstMacro.Items.Count - 1
            Dim MyLines(idx1r) As String
            ' File layout is a header comment, one recorded command per line copied verbatim, QUIT,
            ' then the "// eof" footer.
            outputFile.WriteLine("// Macro File Created by " & RunFlags.ProgramName & "")
            For idx1 As Int16 = 0 To idx1r
                MyLines(idx1) = My.Forms.MDIParent1.lstMacro.Items(idx1)
                outputFile.WriteLine(MyLines(idx1))
            Next
            ' QUIT ends the steps that dlgOpenMacro replays.
            outputFile.WriteLine("QUIT")
            outputFile.WriteLine("// eof")

            outputFile.Close()

            ' After the file is closed, the channel count in SignalBuffers and the main form's
            ' UrLabel are both set from RunFlags.ChannelTotal, and the ActionResults and
            ' IsInteractive flags are cleared.
            SignalBuffers.ChannelCount = RunFlags.ChannelTotal
            sForm.UrLabel.Text = CStr(RunFlags.ChannelTotal)

            RunFlags.ActionResults = False
            RunFlags.IsInteractive = False

            StatusMessages.StatusText = ""
            StatusMessages.Show2()

            ' The closing message is whatever StatusMessages.Value2 holds after Show2, and the
            ' dialog closes once it is dismissed.
            MsgBox(StatusMessages.Value2)
            Me.Close()

        End If
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        ' Cancel clears RunFlags.ActionResults, as a successful save does, and sets DialogResult
        ' to Cancel before closing.
        RunFlags.ActionResults = False
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each control's Tag acts as a key. It goes into StatusMessages.StatusText, Show2 runs, and
    ''' Value2 becomes the control's text. The window title goes through the same three steps.
    ''' </summary>
    Private Sub SetLanguage()

        StatusMessages.StatusText = CStr(Label2.Tag)
        StatusMessages.Show2()
        Label2.Text = StatusMessages.Value2

        StatusMessages.StatusText = ""
        StatusMessages.Show2()
        Me.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(OK_Button.Tag)
        StatusMessages.Show2()
        OK_Button.Text = StatusMessages.Value2

        StatusMessages.StatusText = CStr(Cancel_Button.Tag)
        StatusMessages.Show2()
        Cancel_Button.Text = StatusMessages.Value2

    End Sub

    Private Sub SaveMacro_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set the language on the active form
        SetLanguage()

        Dim ci As New System.Globalization.CultureInfo("en-US")
        System.Globalization.CultureInfo.DefaultThreadCurrentCulture = ci

        ' Check if the file already exists
        Dim vb6FileExists = False
        Dim NextNumber As Integer = 0
        ' Counts up from 1 until macroN.Mac is missing. With macro1.Mac and macro2.Mac present,
        ' the proposal is macro3. The loop ends when vb6FileExists turns True, which happens on
        ' the first missing file.
        While vb6FileExists = False

            NextNumber = NextNumber + 1
            mstrFileName = RunFlags.MacroPath & "\macro" & CStr(NextNumber) & ".Mac"

            If (System.IO.File.Exists(mstrFileName)) = True Then

                vb6FileExists = False

            Else
                vb6FileExists = True
                mstrFileName = RunFlags.MacroPath & "\macro" & CStr(NextNumber) & ".Mac"
                ' RunFlags.TempMac and mstrFileTitle both keep the bare name. OK falls back to
                ' mstrFileTitle when overwriting is declined.
                RunFlags.TempMac = "macro" & CStr(NextNumber)
                mstrFileTitle = RunFlags.TempMac
            End If

        End While

        ' The proposal is shown in TextBox1, and OK is enabled again here because a save disables
        ' it.
        TextBox1.Text = RunFlags.TempMac
        OK_Button.Enabled = True

        ' A new temporary file path is stored in RunFlags.gvintLanguageDatabaseFilename. The file
        ' is opened in Binary mode on a FreeFile handle, myString is written at position 1, and
        ' the handle is closed.
        RunFlags.gvintLanguageDatabaseFilename = My.Computer.FileSystem.GetTempFileName()
        Dim lvnum As Int32 = FreeFile()
        ' Open a tempfile
        FileOpen(lvnum, RunFlags.gvintLanguageDatabaseFilename, OpenMode.Binary)
        ' Save the content to disk
        Dim myString As String = ""
        FilePut(lvnum, myString, 1)
        ' Close the file
        FileClose(lvnum)
        Dim idx As Integer
        idx = 10

        ' The summary is rebuilt from nothing each time the dialog loads.
        ListBox1.Items.Clear()
        ReadMacro()


    End Sub
    Private Sub ReadMacro()
        m_Boolval = True

        Dim szub As String = Space(4)
        Dim cntr1 As Int16 = 0
        Dim x1, y1, z1 As Int16
        Dim strsubstring2 As String
        Dim strsubstring As String
        ' Each recorded line is copied into strLine before dispatch, because the handlers read it
        ' from there.
        For x1 = 0 To My.Forms.MDIParent1.lstMacro.Items.Count - 1

            strLine = My.Forms.MDIParent1.lstMacro.Items(x1)

            ' A command line is a quote, the name, ")", the values and ");", as dlgOpenMacro
            ' replays it. For a quote then "fill)5);", y1 = 0 and z1 = 5, giving "fill".
            y1 = strLine.IndexOf(Chr(34))
            z1 = strLine.IndexOf(")")
            ' Reset for each line, so a name never carries over from the previous line.
            strsubstring = Nothing

            ' A line without ")" gives z1 = -1. The loop then does not run, so the line matches no
            ' command.
            For cntr1 = y1 + 1 To z1 - 1

                strsubstring2 = strLine.Substring(cntr1, 1)
                strsubstring += strsubstring2
            Next

            ' Names are compared in lower case, so "WhileTrue" and "whiletrue" both match.
            If LCase(strsubstring) = "whiletrue" Then
                y1 = z1
                DrawFloodFill()
            End If

            If LCase(strsubstring) = "jumpif" Then
                y1 = z1
                DrawBoxMode()
            End If

            ' Equality is on the whole name, so a "jumpif" line goes to DrawBoxMode above and does
            ' not also reach DrawFreeHand here.
            If LCase(strsubstring) = "jump" Then
                y1 = z1
                DrawFreeHand()
            End If

            If LCase(strsubstring) = "preparebarcode" Then
                y1 = z1
                DrawRectangle()
            End If

            If LCase(strsubstring) = "fill" Then
                y1 = z1
                DrawCircle()
            End If

            If LCase(strsubstring) = "wait" Then
                y1 = z1
                DrawLine()
            End If

            If LCase(strsubstring) = "acquire" Then
                y1 = z1
                DrawPanMode()

            End If

            ' "waitall" adds a localized line directly, without a handler, and does not trigger
            ' the "wait" branch above.
            If LCase(strsubstring) = "waitall" Then
                StatusMessages.StatusText = ""
                StatusMessages.Show2()
                Dim temp = ListBox1.Items.Add(StatusMessages.Value2)
            End If

            If LCase(strsubstring) = "pipette" Then
                y1 = z1

                DrawZoomOut()
            End If

            ' These two names are compared against strings returned by StringTable.DecodeString,
            ' using the same lower-cased name.
            If LCase(strsubstring) = StringTable.DecodeString(17643) Then
                y1 = z1
                DrawZoomWindow()
            End If

            If LCase(strsubstring) = StringTable.DecodeString(17654) Then
                Dim temp = ListBox1.Items.Add("Zoom extends")
            End If


        Next

    End Sub

    Private Sub DrawZoomWindow()

        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim arr As String()

        ' Arguments are the text between the first ")" and the ");". If either is missing,
        ' the loop does not run and strTemp stays Nothing.
        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next

        ' Needs at least three comma-separated fields. Val reads the leading number of each field,
        ' so "2x" gives 2 and a non-numeric field gives 0 rather than an error. Category 0 to 3
        ' adds one line, and Subtype 0 or 1 adds a second line ending with Extra, so one command
        ' adds zero, one or two summary lines.
        arr = strTemp.Split(New Char() {","c})
        RunFlags.Category = CShort(Val(arr(0)))
        RunFlags.Subtype = CShort(Val(arr(1)))
        RunFlags.Extra = CInt(Val(arr(2)))

        If RunFlags.Category = 0 Then
            Dim temp = ListBox1.Items.Add("")
        End If
        If RunFlags.Category = 1 Then
            Dim temp = ListBox1.Items.Add("")
        End If
        If RunFlags.Category = 2 Then ListBox1.Items.Add("")
        If RunFlags.Category = 3 Then ListBox1.Items.Add("")

        If RunFlags.Subtype = 0 Then
            Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.Extra))
        End If
        If RunFlags.Subtype = 1 Then
            Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.Extra))
        End If

    End Sub

    Private Sub DrawZoomOut()
        ' Parses only when the active scan form is a MainForm. Otherwise the line adds nothing to
        ' the summary.
        If (TypeOf EncoderState.ActiveScanForm Is MainForm) Then


            Dim sForm = CType(EncoderState.ActiveScanForm, MainForm)

            Dim szub As Char
            Dim strTemp As String = Nothing
            Dim arr As String()

            m_Idx = strLine.IndexOf(");")
            m_Idx1 = strLine.IndexOf(")")


            For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
                szub = strLine.Substring(cntr1, 1)
                strTemp += szub
            Next

            arr = strTemp.Split(New Char() {","c})

            ' The first field is read as a Double. A value of 0 adds one line, 1 reads the second
            ' field as the zoom factor, and any other value adds nothing.
            If CDbl(arr(0)) = 0 Then ListBox1.Items.Add("")
            If CDbl(arr(0)) = 1 Then

                ' When UsesDecimalComma is False, dots become commas before CSng, which parses with the
                ' current culture. When True, the text is converted as written.
                If EncoderState.UsesDecimalComma = False Then
                    ' For "1,2.5" the second field "2.5" is handed to CSng as "2,5".
                    Dim strPart As String = arr(1)
                    Dim strPart1 As String = arr(1)
                    If strPart.Contains(".") Then
                        strPart1 = strPart.Replace(".", ",")
                    End If
                    RunFlags.ZoomFactor = CSng(strPart1)
                Else
                    RunFlags.ZoomFactor = CSng(arr(1))
                End If
                Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.ZoomFactor) & "")

            End If
        End If

    End Sub


    Private Sub DrawPanMode()
        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim cntr1 As Int16
        Dim arr As String()
        Dim strPart, strPart1 As String

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next

        ' The three fields are PanFactor, then PanX and PanY. In the first branch, X and Y go
        ' through CSng before CShort, so a fractional value is rounded half to even, e.g. 12.5
        ' becomes 12. Only PanFactor appears in the summary.
        arr = strTemp.Split(New Char() {","c})
        If EncoderState.UsesDecimalComma = False Then
            For cntr1 = 0 To 2
                strPart = arr(cntr1)
                strPart1 = strPart
                If strPart.Contains(".") Then
                    strPart1 = strPart.Replace(".", ",")
                End If

                If cntr1 = 0 Then RunFlags.PanFactor = CSng(strPart1)
                If cntr1 = 1 Then RunFlags.PanX = CShort(CSng(strPart1))
                If cntr1 = 2 Then RunFlags.PanY = CShort(CSng(strPart1))
            Next
        Else
            RunFlags.PanFactor = CSng(arr(0))
            RunFlags.PanX = CShort(arr(1))
            RunFlags.PanY = CShort(arr(2))
        End If

        Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.PanFactor))


    End Sub


    Private Sub DrawLine()
        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim arr As String()

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next

        ' The seven fields are, in order, mode, X, Y, red, green, blue and style. Mode, colours
        ' and style go through CByte, so each must be 0 to 255 or the conversion throws
        ' OverflowException. One line is always added, and style 0, 1 or 2 adds a second line with
        ' the three colour values.
        arr = strTemp.Split(New Char() {","c})
        RunFlags.LineMode = CByte(arr(0))
        RunFlags.LineX = CShort(arr(1))
        RunFlags.LineY = CShort(arr(2))
        RunFlags.theRed = CByte(arr(3))
        RunFlags.theGreen = CByte(arr(4))
        RunFlags.TheBlue = CByte(arr(5))
        RunFlags.LineStyle = CByte(arr(6))

        Dim temp = ListBox1.Items.Add("")
        If RunFlags.LineStyle = 0 Then
            Dim temp1 = ListBox1.Items.Add("" & CStr(RunFlags.theRed) & "" & CStr(RunFlags.theGreen) & "" & CStr(RunFlags.TheBlue))
        End If
        If RunFlags.LineStyle = 1 Then
            Dim temp1 = ListBox1.Items.Add("" & CStr(RunFlags.theRed) & "" & CStr(RunFlags.theGreen) & "" & CStr(RunFlags.TheBlue))
        End If
        If RunFlags.LineStyle = 2 Then
            Dim temp1 = ListBox1.Items.Add("" & CStr(RunFlags.theRed) & "" & CStr(RunFlags.theGreen) & "" & CStr(RunFlags.TheBlue))
        End If


    End Sub

    Private Sub DrawCircle()
        Dim szub As Char
        Dim strTemp As String = Nothing

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next


        ' The whole argument text is one Short. For "fill)5);", strTemp is "5" and pmY3 is 5. A
        ' value above 32767 makes CShort throw OverflowException.
        RunFlags.pmY3 = CShort(strTemp)

        Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.pmY3))

    End Sub


    Private Sub DrawRectangle()
        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim strPart, strPart1 As String

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next

        ' The single argument becomes RectangleValue. When UsesDecimalComma is False it gets the
        ' same dot-to-comma rewrite as the other handlers, so "0.25" reaches CSng as "0,25".
        If EncoderState.UsesDecimalComma = False Then

            strPart = strTemp
            strPart1 = strTemp
            If strPart.Contains(".") Then
                strPart1 = strPart.Replace(".", ",")
            End If
            RunFlags.RectangleValue = CSng(strPart1)

        Else

            RunFlags.RectangleValue = CSng(strTemp)

        End If


        ListBox1.Items.Add("" & CStr(RunFlags.RectangleValue) & "")

    End Sub
    Private Sub DrawFreeHand()
        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim cntr1 As Int16
        Dim idx2 As Int16
        Dim arr As String()
        Dim arrValues As String()
        Dim strPart, strPart1 As String

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")

        For cntr1 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub

        Next

        ' Layout is mode, count N, a value, then N numbers at positions 3 to N+2. For
        ' "jump)4,2,0,1.5,2.5);" the numbers are "1.5" and "2.5".
        arr = strTemp.Split(New Char() {","c})
        RunFlags.FreehandMode = CByte(arr(0))
        RunFlags.FreehandCount = CByte(arr(1))
        RunFlags.FreehandValue = CSng(arr(2))
        ' ReDim without Preserve replaces Factors10 with a zeroed array of FreehandCount + 1
        ' elements and drops the values from any earlier jump line. arr must hold at least
        ' FreehandCount + 3 fields for the copy below.
        ReDim EncoderState.Factors10(RunFlags.FreehandCount)
        ReDim arrValues(RunFlags.FreehandCount)

        For cntr1 = 0 To RunFlags.FreehandCount - 1
            idx2 = cntr1 + 3
            arrValues(cntr1) = arr(idx2)
        Next

        If EncoderState.UsesDecimalComma = False Then
            For cntr1 = 0 To RunFlags.FreehandCount - 1
                strPart = arrValues(cntr1)
                strPart1 = strPart
                If strPart.Contains(".") Then
                    strPart1 = strPart.Replace(".", ",")
                End If
                EncoderState.Factors10(cntr1) = CSng(strPart1)
            Next
        Else
            For cntr1 = 0 To RunFlags.FreehandCount - 1
                strPart1 = arrValues(cntr1)
                EncoderState.Factors10(cntr1) = CSng(strPart1)
            Next
        End If


        ' Modes 0 to 2 show the first two values and mode 3 shows FreehandValue. Mode 4 shows the
        ' count, then one line per value numbered from 1. Any other mode adds nothing.
        If RunFlags.FreehandMode = 0 Then ListBox1.Items.Add("" & CStr(EncoderState.Factors10(0)) & "" & CStr(EncoderState.Factors10(1)) & "")
        If RunFlags.FreehandMode = 1 Then ListBox1.Items.Add("" & CStr(EncoderState.Factors10(0)) & "" & CStr(EncoderState.Factors10(1)) & "")
        If RunFlags.FreehandMode = 2 Then
            Dim temp = ListBox1.Items.Add("" & CStr(EncoderState.Factors10(0)) & "" & CStr(EncoderState.Factors10(1)) & "")
        End If
        If RunFlags.FreehandMode = 3 Then
            Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.FreehandValue) & "")
        End If
        If RunFlags.FreehandMode = 4 Then
            ListBox1.Items.Add("" & CStr(RunFlags.FreehandCount) & "")
            For cntr1 = 0 To RunFlags.FreehandCount - 1
                ListBox1.Items.Add("" & CStr(cntr1 + 1) & "" & CStr(EncoderState.Factors10(cntr1)) & "")
            Next
        End If



    End Sub

    Private Sub DrawBoxMode()
        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim arr As String()
        Dim strPart, strPart1 As String

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next

        ' The fields are style, width and height. Width and height get the dot-to-comma rewrite
        ' when UsesDecimalComma is False, and style 0 to 2 adds one summary line with both.
        arr = strTemp.Split(New Char() {","c})
        RunFlags.Style = CByte(arr(0))
        If EncoderState.UsesDecimalComma = False Then
            strPart = arr(1)
            strPart1 = strPart
            If strPart.Contains(".") Then strPart1 = strPart.Replace(".", ",")
            RunFlags.Width2 = CSng(strPart1)
            strPart = arr(2)
            strPart1 = strPart
            If strPart.Contains(".") Then strPart1 = strPart.Replace(".", ",")
            RunFlags.Height2 = CSng(strPart1)
        Else
            RunFlags.Width2 = CSng(arr(1))
            RunFlags.Height2 = CSng(arr(2))
        End If

        If RunFlags.Style = 0 Then ListBox1.Items.Add("" & CStr(RunFlags.Width2) & "" & CStr(RunFlags.Height2) & "")
        If RunFlags.Style = 1 Then ListBox1.Items.Add("" & CStr(RunFlags.Width2) & "" & CStr(RunFlags.Height2) & "")
        If RunFlags.Style = 2 Then
            Dim temp = ListBox1.Items.Add("" & CStr(RunFlags.Width2) & "" & CStr(RunFlags.Height2) & "")
        End If

    End Sub

    Private Sub DrawFloodFill()
        Dim szub As Char
        Dim strTemp As String = Nothing
        Dim arr As String()

        m_Idx = strLine.IndexOf(");")
        m_Idx1 = strLine.IndexOf(")")


        For cntr1 As Int16 = m_Idx1 + 1 To m_Idx - 1
            szub = strLine.Substring(cntr1, 1)
            strTemp += szub
        Next


        ' The four fields are pmX as Byte, pmY as Integer, and pmX1 and pmY1 as Short. A pmX of 1
        ' adds a line without values. Any other pmX adds a line ending with pmY, so
        ' "whiletrue)0,25,1,2);" shows 25.
        arr = strTemp.Split(New Char() {","c})
        RunFlags.pmX = CByte(arr(0))
        RunFlags.pmY = CInt(arr(1))
        RunFlags.pmX1 = CShort(arr(2))
        RunFlags.pmY1 = CShort(arr(3))

        If RunFlags.pmX = 1 Then
            Dim temp = ListBox1.Items.Add("")
        Else
            ListBox1.Items.Add("" & CStr(RunFlags.pmY))
        End If

    End Sub

End Class
End Namespace
