' Loads a macro file chosen in the list, shows each raw line in ListBox2 and builds a readable
' step list in lstMacro2. OnMacroSelected builds the path and calls LoadMacroFile, which feeds
' each line through ParseLine while _channelD counts lines. ParseLine takes the key before "=" and
' passes the value to a matching parser, with _startIndex marking where the value begins. The form
' fields _listMode, _currentLine, _startIndex and _endIndex are shared between these methods. With
' _listMode True the parsers only describe each step; with False they run the matching form.
Namespace PelmeLin
Partial Public Class dlgBath
    Inherits System.Windows.Forms.Form


    Private Sub OnMacroSelected(sender As Object, e As EventArgs) Handles lstMacro.SelectedIndexChanged
        ' Any failure below, such as a cleared selection (SelectedIndex -1) or a missing or
        ' unreadable file, jumps to the label and ends the handler silently.
        On Error GoTo err_lstMacro_SelectedIndexChanged
        '*** Macroauswahl ***
        Dim szMacroFileName As String
        _mode = lstMacro.SelectedIndex
        szMacroFileName = lstMacro.Items(_mode).ToString
        lstMacro2.Items.Clear()
        ListBox2.Items.Clear()
        ' The macro path is MacroPath, a backslash, the list entry text and ".Mac"; the entry text
        ' is not checked.
        _currentFilePath = App.RunFlags.MacroPath & "\" & szMacroFileName & ".Mac"
        LoadMacroFile()

err_lstMacro_SelectedIndexChanged:
    End Sub
    Private Sub LoadMacroFile()

        ' Loading only lists steps, so every parser called from ParseLine adds text to lstMacro2
        ' and opens no processing form.
        _listMode = True

        _fileNumber = FreeFile()

        Dim szIndex As String
        Dim szTemp As String = Space(4)
        Dim green As Short = 0
        Dim iSearchIndex As Short

        Dim writer As System.IO.StreamReader
        ' The reader is created outside the Try, so an open failure goes straight to the caller's
        ' error handler.
        writer = New System.IO.StreamReader(_currentFilePath)
        Try
        _currentLine = ""
        ' ParseLine reads _currentLine and treats it as the header only while _channelD is 0, so
        ' the counter must be zero when loading starts.
        Do While writer.Peek <> -1
            _currentLine = writer.ReadLine
            Call ParseLine()
            ListBox2.Items.Add(_currentLine)
            _channelD = _channelD + 1
        Loop

        _channelH = 0
        _channelI = 0
        ' After this loop _channelI is the index of the last line equal to "*]". If no line
        ' matches, it stays 0.
        For iSearchIndex = 0 To ListBox2.Items.Count - 1
            szIndex = CType(ListBox2.Items(iSearchIndex), String)
            If szIndex = "*]" Then _channelI = iSearchIndex

        Next

        ' The backward scan looks for the nearest line above the last "*]" that starts with "[".
        ' For example, with lines "[A]", "x", "[B]", "*]", _channelI is 3 and the scan finds index
        ' 2, so _channelH becomes 2. If _channelI is 0, the loop does not run.
        For iSearchIndex = _channelI - 1 To 0 Step -1
            szIndex = CType(ListBox2.Items(iSearchIndex), String)

            If szIndex.Contains("[") Then
                If szIndex.IndexOf("[") = 0 Then
                    _channelH = iSearchIndex
                    ' Exit Sub inside the Try still runs the Finally block, but it skips the
                    ' assignment to _channelG, so _channelG is set only when no such line is
                    ' found.
                    Exit Sub
                End If
            End If
        Next
        _channelG = _channelD
        Finally
            writer.Close()
        End Try
    End Sub

    Private Sub ParseLine()

        Dim i As Short
        Dim myChar As Char
        Dim szMacroKey As String
        Dim iscbeaminosearch As String
        Dim seacholduit As String
        Dim myCharString As String
        Dim seacholduitLengh As Integer

        ' The first line only has its text between "[" and "]" gathered into a local; no parser
        ' runs for it.
        If _channelD = 0 Then
            _startIndex = _currentLine.IndexOf("[") 'Anfang Bearbeitungsebene
            _endIndex = _currentLine.IndexOf("]") 'Bearbeitungsebene Ende Anfang 
            myCharString = Nothing
            For i = _startIndex + 1 To _endIndex - 1
                myChar = _currentLine.Substring(i, 1)
                myCharString = myCharString & myChar
            Next i
        Else
            ' Later lines are parsed only when they have no "[". Lines with "[" just appear in
            ' ListBox2.
            If _currentLine.Contains("[") = False Then
                myCharString = Nothing
                ' Here IndexOf("[") is -1, so the loop starts at index 0. The key is the text from
                ' the start of the line up to the character before "=".
                _startIndex = _currentLine.IndexOf("[")
                _endIndex = _currentLine.IndexOf("=")
                Dim StartAmi, EndeAmi As Object
                For i = _startIndex + 1 To _endIndex - 1
                    myChar = _currentLine.Substring(i, 1)
                    myCharString = myCharString & myChar

                Next i
                If LCase(myCharString) = "cbeamino" Then

                    Dim myfolder As String
                    myfolder = My.Computer.FileSystem.SpecialDirectories.MyDocuments

                    ' Both branches leave myStr as the same CBEami_Balken folder under My
                    ' Documents. A failed directory creation is ignored, and the path is still
                    ' used.
                    Dim myStr As String = myfolder & "\CBEami_Balken"


                    If System.IO.Directory.Exists(myfolder & "\CBEami_Balken") = False Then
                        Dim myDir As String
                        myDir = myfolder & "\CBEami_Balken"
                        If My.Computer.FileSystem.DirectoryExists(myDir) = False Then
                            Try
                                My.Computer.FileSystem.CreateDirectory(myDir)
                                myStr = myDir
                            Catch ex As System.Exception

                            End Try
                        End If

                    End If
                    ' Create the new name of the folder with time and date
                    Dim vbKurzDateTime As DateTime = Date.Now

                    Dim vbKurzdt As String

                    ' After dots are removed and the space becomes "_", the name has the form
                    ' ddMMyyyy_HHmmss, 15 characters, below the CBEami_Balken folder.
                    vbKurzdt = vbKurzDateTime.ToString("dd.MM.yyyy HH.mm.ss")

                    Dim mbechange As String
                    mbechange = Replace(vbKurzdt, ".", "")
                    vbKurzdt = mbechange
                    mbechange = Replace(vbKurzdt, " ", "_")
                    vbKurzdt = mbechange

                    App.AppState.ActiveLayer = myStr & "\" & vbKurzdt


                    StartAmi = _currentLine.IndexOf("=") + 1
                    EndeAmi = _currentLine.IndexOf("]")
                    seacholduitLengh = EndeAmi - StartAmi
                    ' The value is the text between "=" and the first "]". For example,
                    ' "cbeamino=a.txt, b.txt] ..." gives "a.txt, b.txt", which the split below
                    ' turns into two project files. The split needs comma plus space as its
                    ' separator.
                    iscbeaminosearch = _currentLine.Substring(StartAmi, seacholduitLengh)
                    If iscbeaminosearch <> "nicht ausgewählt" Then


                        App.AppState.IsReady = False

                        App.AppState.ProjectFiles = iscbeaminosearch.Split(New String() {", "}, StringSplitOptions.None)
                        App.AppState.IsDirty = False
                        lstMacro2.Items.Add("Importdaten")
                        For i = 0 To App.AppState.ProjectFiles.Length - 1
                            Dim ihcbeami As Integer = lstMacro2.Items.Add("    " & App.AppState.ProjectFiles(i))

                        Next i

                    End If

                    ' This is the opposite case to the check above, so exactly one of the two
                    ' blocks runs and sets IsReady and IsDirty the other way round.
                    If iscbeaminosearch = "nicht ausgewählt" Then
                        App.AppState.IsDirty = True
                        Dim iscbeamim As Integer
                        iscbeamim = lstMacro2.Items.Add("Importdaten")
                        App.AppState.IsReady = True
                    End If
                    App.AppState.IsBusy = True


                    StartAmi = _currentLine.IndexOf("]") + 1
                    EndeAmi = _currentLine.IndexOf(App.StringTable.DecodeString(17291))
                    seacholduitLengh = EndeAmi - StartAmi

                    ' The import target is the text after "]" up to the decoded marker, including
                    ' the leading space. That is why the comparison string starts with a space.
                    seacholduit = _currentLine.Substring(StartAmi, seacholduitLengh)
                    If seacholduit = " Import ohne_Ziel" Then
                        App.AppState.ExportPath = App.AppState.ActiveLayer
                        lstMacro2.Items.Add("Importziel")
                        lstMacro2.Items.Add(App.AppState.ExportPath)

                        ' Without a target, the export goes to the new timestamp folder.
                        ' _hasOutput is not set on this path.
                        Exit Sub
                    End If

                    If seacholduit <> " Import ohne_Ziel" Then

                        ' A target folder that does not exist is reported and then replaced by the
                        ' timestamp folder, so ExportPath always names either an existing folder
                        ' or the new one.
                        If My.Computer.FileSystem.DirectoryExists(seacholduit) = False Then
                            Dim dlgResult As DialogResult = System.Windows.Forms.MessageBox.Show("The dir do not exist2:  " & seacholduit + "   ", "Info")
                            seacholduit = App.AppState.ActiveLayer
                        End If
                        Dim indexMA As Integer = lstMacro2.Items.Add("Importziel ")
                        Dim httpMA As Integer = lstMacro2.Items.Add(seacholduit)

                        App.AppState.ExportPath = seacholduit
                        _hasOutput = True
                        ' Both target branches end the sub, so a cbeamino line never reaches the
                        ' key dispatch below.
                        Exit Sub
                    End If
                End If

                myCharString = Nothing
                _startIndex = _currentLine.IndexOf("[")
                _endIndex = _currentLine.IndexOf("=")
                For i = _startIndex + 1 To _endIndex - 1
                    myChar = _currentLine.Substring(i, 1)
                    myCharString = myCharString & myChar
                Next i
                szMacroKey = myCharString

                ' Each key check is a separate If against a lowercased key. Setting _startIndex to
                ' the "=" position lets the called parser read the value that follows it.
                If LCase(myCharString) = App.StringTable.DecodeString(17531) Then
                    _startIndex = _endIndex
                    ParseMacroParams()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17544) Then
                    _startIndex = _endIndex
                    FillMacroDetails()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17557) Then
                    _startIndex = _endIndex
                    LoadMacroRecord()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17566) Then
                    _startIndex = _endIndex
                    ParseDewowSetting()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17577) Then
                    _startIndex = _endIndex
                    ParseStackSetting()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17588) Then
                    _startIndex = _endIndex
                    ParseMacroSettings()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17599) Then
                    _startIndex = _endIndex
                    ParseScaleSettings()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17606) Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(17617)
                    App.StatusMessages.Show2()
                    App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                    ' When listing, only the status text is shown as a step. When running, the
                    ' label is updated and the matching form processes the data.
                    If _listMode = True Then
                        lstMacro2.Items.Add(App.StatusMessages.Value2)
                    End If
                    If _listMode = False Then
                        FunctionLabel.Text = App.StatusMessages.PreviousMessage
                        My.Forms.dlgSubDC.RunAsMacro()
                    End If
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17632) Then
                    _startIndex = _endIndex
                    ShowResult()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17643) Then
                    _startIndex = _endIndex
                    FillMacroList()
                End If
                If LCase(myCharString) = App.StringTable.DecodeString(17654) Then
                    App.StatusMessages.StatusText = App.StringTable.DecodeString(17661)
                    App.StatusMessages.Show2()
                    App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
                    If _listMode = True Then
                        Dim iFunction As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage)
                    End If
                    If _listMode = False Then
                        FunctionLabel.Text = App.StatusMessages.PreviousMessage
                        My.Forms.Envelope.HideAndProcess()
                    End If
                End If

            End If

        End If

    End Sub
    Private Sub ParseMacroParams()

        Dim strData As String = Nothing
        ' The value runs from just after "=" (_startIndex) to the decoded end marker.
        _endIndex = _currentLine.IndexOf(App.StringTable.DecodeString(17291))
        Dim MyChar As Char
        Dim myStartMemberPos As Short
        Dim strbbb() As String

        For myStartMemberPos = _startIndex + 1 To _endIndex - 1
            MyChar = _currentLine.Substring(myStartMemberPos, 1)
            strData = strData & MyChar
        Next myStartMemberPos
        ' The first four comma-separated fields are converted in order. For example, "1,250,3,40"
        ' gives base 1, width 250, width lost 3 and member length 40. Fewer than four fields, or a
        ' value that does not convert, throws here.
        strbbb = strData.Split(",")
        App.RunFlags.MacroBaseCollect = CType(strbbb(0), Byte)
        App.RunFlags.MacroWidthCollect = CType(strbbb(1), Integer)
        App.RunFlags.WidthLost = CType(strbbb(2), Short)
        App.RunFlags.MemberLength = CType(strbbb(3), Short)



        If _listMode = True Then
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17676)
            App.StatusMessages.Show2()
            App.StatusMessages.PreviousMessage = App.StatusMessages.Value2
            App.StatusMessages.StatusText = App.StringTable.DecodeString(17691)
            App.StatusMessages.Show2()
            App.StatusMessages.LastMessage = App.StatusMessages.Value2
            ' When base collection is 1, the list line joins both messages before the width;
            ' otherwise only the second message and the width are shown.
            If App.RunFlags.MacroBaseCollect = 1 Then
                Dim iBaseRow As Integer = lstMacro2.Items.Add(App.StatusMessages.PreviousMessage + " " + App.StatusMessages.LastMessage + App.StringTable.DecodeString(3768) + CType(App.RunFlags.MacroWidthCollect, String))
            Else
                Dim iWidthRow As Integer = lstMacro2.Items.Add(App.StatusMessages.LastMessage + App.StringTable.DecodeString(3768) + CType(App.RunFlags.MacroWidthCollect, String))
            End If
        End If

        If _listMode = False Then
            ' In run mode the label shows whatever LastMessage already holds, because it is only
            ' set in the listing branch above.
            FunctionLabel.Text = App.StatusMessages.LastMessage
            My.Forms.dlgBkGr.MBackG()
        End If

    End Sub
End Class
End Namespace
